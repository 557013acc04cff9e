' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace TaskWizard
    Public NotInheritable Class ResourceStrings
        Public Shared Function [ActionPanelName](ParamArray args As Object()) As String
            Return NameOf([ActionPanelName])
        End Function
        Public Shared Function [ActivityFile](ParamArray args As Object()) As String
            Return NameOf([ActivityFile])
        End Function
        Public Shared Function [ActivityLogTableName](ParamArray args As Object()) As String
            Return NameOf([ActivityLogTableName])
        End Function
        Public Shared Function [ActivityLogWriter](ParamArray args As Object()) As String
            Return NameOf([ActivityLogWriter])
        End Function
        Public Shared Function [ActivityLog_View_Failure](ParamArray args As Object()) As String
            Return NameOf([ActivityLog_View_Failure])
        End Function
        Public Shared Function [ActivityStep](ParamArray args As Object()) As String
            Return NameOf([ActivityStep])
        End Function
        Public Shared Function [ActivityViewName](ParamArray args As Object()) As String
            Return NameOf([ActivityViewName])
        End Function
        Public Shared Function [AddButtonClickError](ParamArray args As Object()) As String
            Return NameOf([AddButtonClickError])
        End Function
        Public Shared Function [AddButtonKey](ParamArray args As Object()) As String
            Return NameOf([AddButtonKey])
        End Function
        Public Shared Function [AddButtonName](ParamArray args As Object()) As String
            Return NameOf([AddButtonName])
        End Function
        Public Shared Function [AddButtonText](ParamArray args As Object()) As String
            Return NameOf([AddButtonText])
        End Function
        Public Shared Function [AddCharMapPreInit1](ParamArray args As Object()) As String
            Return NameOf([AddCharMapPreInit1])
        End Function
        Public Shared Function [AddCharMapPreInit2](ParamArray args As Object()) As String
            Return NameOf([AddCharMapPreInit2])
        End Function
        Public Shared Function [AddColumnSpecError](ParamArray args As Object()) As String
            Return NameOf([AddColumnSpecError])
        End Function
        Public Shared Function [AddControlPanelRowError](ParamArray args As Object()) As String
            Return NameOf([AddControlPanelRowError])
        End Function
        Public Shared Function [AddControlPanelToModelError](ParamArray args As Object()) As String
            Return NameOf([AddControlPanelToModelError])
        End Function
        Public Shared Function [AddDriveProcessText](ParamArray args As Object()) As String
            Return NameOf([AddDriveProcessText])
        End Function
        Public Shared Function [AddEditCategoryForm_CategoryExits1](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_CategoryExits1])
        End Function
        Public Shared Function [AddEditCategoryForm_CategoryExits2](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_CategoryExits2])
        End Function
        Public Shared Function [AddEditCategoryForm_ColorStringARGB](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_ColorStringARGB])
        End Function
        Public Shared Function [AddEditCategoryForm_ColorStringCustomColor](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_ColorStringCustomColor])
        End Function
        Public Shared Function [AddEditCategoryForm_DialogInputBlank](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_DialogInputBlank])
        End Function
        Public Shared Function [AddEditCategoryForm_ErrorDuringColorFill](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_ErrorDuringColorFill])
        End Function
        Public Shared Function [AddEditCategoryForm_ErrorGettingSelectedCategoryColor](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_ErrorGettingSelectedCategoryColor])
        End Function
        Public Shared Function [AddEditCategoryForm_InvalidInput](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_InvalidInput])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_Text](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_Text])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_cbNewColor_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_cbNewColor_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_cmdCancel_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_cmdCancel_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_cmdCancel_Text](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_cmdCancel_Text])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_cmdOK_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_cmdOK_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_cmdOK_Text](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_cmdOK_Text])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_lblColor_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_lblColor_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_lblColor_Text](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_lblColor_Text])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_lblName_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_lblName_Name])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_lblName_Text](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_lblName_Text])
        End Function
        Public Shared Function [AddEditCategoryForm_frmAddEditCategory_txtbxNewName_Name](ParamArray args As Object()) As String
            Return NameOf([AddEditCategoryForm_frmAddEditCategory_txtbxNewName_Name])
        End Function
        Public Shared Function [AddFolderProcessText](ParamArray args As Object()) As String
            Return NameOf([AddFolderProcessText])
        End Function
        Public Shared Function [AddFunctionItemError](ParamArray args As Object()) As String
            Return NameOf([AddFunctionItemError])
        End Function
        Public Shared Function [AddIconSource](ParamArray args As Object()) As String
            Return NameOf([AddIconSource])
        End Function
        Public Shared Function [AddImageName](ParamArray args As Object()) As String
            Return NameOf([AddImageName])
        End Function
        Public Shared Function [AddMappingRowError](ParamArray args As Object()) As String
            Return NameOf([AddMappingRowError])
        End Function
        Public Shared Function [AddProfileCaption](ParamArray args As Object()) As String
            Return NameOf([AddProfileCaption])
        End Function
        Public Shared Function [AddProfileErrorMessage](ParamArray args As Object()) As String
            Return NameOf([AddProfileErrorMessage])
        End Function
        Public Shared Function [AddPropertiesError](ParamArray args As Object()) As String
            Return NameOf([AddPropertiesError])
        End Function
        Public Shared Function [AddTemplate](ParamArray args As Object()) As String
            Return NameOf([AddTemplate])
        End Function
        Public Shared Function [AddTemplateName](ParamArray args As Object()) As String
            Return NameOf([AddTemplateName])
        End Function
        Public Shared Function [AddTemplatePart1](ParamArray args As Object()) As String
            Return NameOf([AddTemplatePart1])
        End Function
        Public Shared Function [AddTemplatePart2](ParamArray args As Object()) As String
            Return NameOf([AddTemplatePart2])
        End Function
        Public Shared Function [AddUserFolderSource](ParamArray args As Object()) As String
            Return NameOf([AddUserFolderSource])
        End Function
        Public Shared Function [AddWorkflowOp](ParamArray args As Object()) As String
            Return NameOf([AddWorkflowOp])
        End Function
        Public Shared Function [AllListExportOption](ParamArray args As Object()) As String
            Return NameOf([AllListExportOption])
        End Function
        Public Shared Function [AllListTitle](ParamArray args As Object()) As String
            Return NameOf([AllListTitle])
        End Function
        Public Shared Function [AllMonthsText](ParamArray args As Object()) As String
            Return NameOf([AllMonthsText])
        End Function
        Public Shared Function [AppDataFolderText](ParamArray args As Object()) As String
            Return NameOf([AppDataFolderText])
        End Function
        Public Shared Function [AppDataSubFolder](ParamArray args As Object()) As String
            Return NameOf([AppDataSubFolder])
        End Function
        Public Shared Function [AppendPanelName](ParamArray args As Object()) As String
            Return NameOf([AppendPanelName])
        End Function
        Public Shared Function [AppendTextBoxName](ParamArray args As Object()) As String
            Return NameOf([AppendTextBoxName])
        End Function
        Public Shared Function [ApplicationDataPath](ParamArray args As Object()) As String
            Return NameOf([ApplicationDataPath])
        End Function
        Public Shared Function [ApplicationExportAbsolutePath](ParamArray args As Object()) As String
            Return NameOf([ApplicationExportAbsolutePath])
        End Function
        Public Shared Function [ApplicationTitleError](ParamArray args As Object()) As String
            Return NameOf([ApplicationTitleError])
        End Function
        Public Shared Function [ApprovalCommentColumnUniqueKey](ParamArray args As Object()) As String
            Return NameOf([ApprovalCommentColumnUniqueKey])
        End Function
        Public Shared Function [ApprovalStatusColumnUniqueKey](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusColumnUniqueKey])
        End Function
        Public Shared Function [ApprovalStatusError](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusError])
        End Function
        Public Shared Function [ApprovalStatusMappingError](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusMappingError])
        End Function
        Public Shared Function [ApprovedStatusText](ParamArray args As Object()) As String
            Return NameOf([ApprovedStatusText])
        End Function
        Public Shared Function [ApprovedStatusValue](ParamArray args As Object()) As String
            Return NameOf([ApprovedStatusValue])
        End Function
        Public Shared Function [ApproverCommentsKey](ParamArray args As Object()) As String
            Return NameOf([ApproverCommentsKey])
        End Function
        Public Shared Function [ApproverCommentsMappingError](ParamArray args As Object()) As String
            Return NameOf([ApproverCommentsMappingError])
        End Function
        Public Shared Function [AtLogOn](ParamArray args As Object()) As String
            Return NameOf([AtLogOn])
        End Function
        Public Shared Function [AtSystemStartup](ParamArray args As Object()) As String
            Return NameOf([AtSystemStartup])
        End Function
        Public Shared Function [AtText](ParamArray args As Object()) As String
            Return NameOf([AtText])
        End Function
        Public Shared Function [BackGroundPanelName](ParamArray args As Object()) As String
            Return NameOf([BackGroundPanelName])
        End Function
        Public Shared Function [Backslash](ParamArray args As Object()) As String
            Return NameOf([Backslash])
        End Function
        Public Shared Function [BackslashText](ParamArray args As Object()) As String
            Return NameOf([BackslashText])
        End Function
        Public Shared Function [Backslash_](ParamArray args As Object()) As String
            Return NameOf([Backslash_])
        End Function
        Public Shared Function [BackstageLicenseTab](ParamArray args As Object()) As String
            Return NameOf([BackstageLicenseTab])
        End Function
        Public Shared Function [BackupSettingsPrefix](ParamArray args As Object()) As String
            Return NameOf([BackupSettingsPrefix])
        End Function
        Public Shared Function [BasePanelName](ParamArray args As Object()) As String
            Return NameOf([BasePanelName])
        End Function
        Public Shared Function [BindComboLogAction](ParamArray args As Object()) As String
            Return NameOf([BindComboLogAction])
        End Function
        Public Shared Function [BindGridItemsLogMethod](ParamArray args As Object()) As String
            Return NameOf([BindGridItemsLogMethod])
        End Function
        Public Shared Function [BindGridProcess](ParamArray args As Object()) As String
            Return NameOf([BindGridProcess])
        End Function
        Public Shared Function [BindRowErrorMessage](ParamArray args As Object()) As String
            Return NameOf([BindRowErrorMessage])
        End Function
        Public Shared Function [BlankPageUrl](ParamArray args As Object()) As String
            Return NameOf([BlankPageUrl])
        End Function
        Public Shared Function [BrowserNavigationError](ParamArray args As Object()) As String
            Return NameOf([BrowserNavigationError])
        End Function
        Public Shared Function [ButtonImagesStreamKey](ParamArray args As Object()) As String
            Return NameOf([ButtonImagesStreamKey])
        End Function
        Public Shared Function [ButtonRecalculateName](ParamArray args As Object()) As String
            Return NameOf([ButtonRecalculateName])
        End Function
        Public Shared Function [ButtonRecalculateText](ParamArray args As Object()) As String
            Return NameOf([ButtonRecalculateText])
        End Function
        Public Shared Function [CBO_FILE_OPTION](ParamArray args As Object()) As String
            Return NameOf([CBO_FILE_OPTION])
        End Function
        Public Shared Function [CMD_BTN_BROWSE](ParamArray args As Object()) As String
            Return NameOf([CMD_BTN_BROWSE])
        End Function
        Public Shared Function [COMMON_CSV](ParamArray args As Object()) As String
            Return NameOf([COMMON_CSV])
        End Function
        Public Shared Function [COMMON_DB_READER_CON_MENU](ParamArray args As Object()) As String
            Return NameOf([COMMON_DB_READER_CON_MENU])
        End Function
        Public Shared Function [COMMON_OPEN_DIALOG_FILE_TITLE](ParamArray args As Object()) As String
            Return NameOf([COMMON_OPEN_DIALOG_FILE_TITLE])
        End Function
        Public Shared Function [COMMON_OPEN_DIALOG_FILTER](ParamArray args As Object()) As String
            Return NameOf([COMMON_OPEN_DIALOG_FILTER]) & "|*.*"
        End Function
        Public Shared Function [COMMON_USER_CRED_PANEL](ParamArray args As Object()) As String
            Return NameOf([COMMON_USER_CRED_PANEL])
        End Function
        Public Shared Function [CSV_MENU_ITEM_NAME](ParamArray args As Object()) As String
            Return NameOf([CSV_MENU_ITEM_NAME])
        End Function
        Public Shared Function [CUCheckinOptionName](ParamArray args As Object()) As String
            Return NameOf([CUCheckinOptionName])
        End Function
        Public Shared Function [CUCheckinOptionText](ParamArray args As Object()) As String
            Return NameOf([CUCheckinOptionText])
        End Function
        Public Shared Function [CULeaveAsIsOptionName](ParamArray args As Object()) As String
            Return NameOf([CULeaveAsIsOptionName])
        End Function
        Public Shared Function [CULeaveAsIsOptionText](ParamArray args As Object()) As String
            Return NameOf([CULeaveAsIsOptionText])
        End Function
        Public Shared Function [CUOverwriteOptionName](ParamArray args As Object()) As String
            Return NameOf([CUOverwriteOptionName])
        End Function
        Public Shared Function [CUOverwriteOptionText](ParamArray args As Object()) As String
            Return NameOf([CUOverwriteOptionText])
        End Function
        Public Shared Function [CacheDocumentTypeSource](ParamArray args As Object()) As String
            Return NameOf([CacheDocumentTypeSource])
        End Function
        Public Shared Function [CalculateSizeProcessText](ParamArray args As Object()) As String
            Return NameOf([CalculateSizeProcessText])
        End Function
        Public Shared Function [CamlFieldValueOption](ParamArray args As Object()) As String
            Return NameOf([CamlFieldValueOption])
        End Function
        Public Shared Function [CancelButtonName](ParamArray args As Object()) As String
            Return NameOf([CancelButtonName])
        End Function
        Public Shared Function [CancelButtonText](ParamArray args As Object()) As String
            Return NameOf([CancelButtonText])
        End Function
        Public Shared Function [CannotPerformImport](ParamArray args As Object()) As String
            Return NameOf([CannotPerformImport])
        End Function
        Public Shared Function [CellClickText](ParamArray args As Object()) As String
            Return NameOf([CellClickText])
        End Function
        Public Shared Function [CellContentClickLogMethod](ParamArray args As Object()) As String
            Return NameOf([CellContentClickLogMethod])
        End Function
        Public Shared Function [CellMouseMoveLogMethod](ParamArray args As Object()) As String
            Return NameOf([CellMouseMoveLogMethod])
        End Function
        Public Shared Function [ChangeTaskNameFailed](ParamArray args As Object()) As String
            Return NameOf([ChangeTaskNameFailed])
        End Function
        Public Shared Function [CharMaps](ParamArray args As Object()) As String
            Return NameOf([CharMaps])
        End Function
        Public Shared Function [CharacterMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([CharacterMappingsGroupName])
        End Function
        Public Shared Function [CharacterNoColumns1](ParamArray args As Object()) As String
            Return NameOf([CharacterNoColumns1])
        End Function
        Public Shared Function [CheckBothColumnMappingError](ParamArray args As Object()) As String
            Return NameOf([CheckBothColumnMappingError])
        End Function
        Public Shared Function [CheckButtonClickedProcess](ParamArray args As Object()) As String
            Return NameOf([CheckButtonClickedProcess])
        End Function
        Public Shared Function [CheckDuplicateError](ParamArray args As Object()) As String
            Return NameOf([CheckDuplicateError])
        End Function
        Public Shared Function [CheckInCommentsError](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentsError])
        End Function
        Public Shared Function [CheckInCommentsKey](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentsKey])
        End Function
        Public Shared Function [CheckInCommentsMappingError](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentsMappingError])
        End Function
        Public Shared Function [CheckItemsLogMethod](ParamArray args As Object()) As String
            Return NameOf([CheckItemsLogMethod])
        End Function
        Public Shared Function [CheckSingleColumnMappingError](ParamArray args As Object()) As String
            Return NameOf([CheckSingleColumnMappingError])
        End Function
        Public Shared Function [CheckedCellValue](ParamArray args As Object()) As String
            Return NameOf([CheckedCellValue])
        End Function
        Public Shared Function [CheckedOutFillerPanelName](ParamArray args As Object()) As String
            Return NameOf([CheckedOutFillerPanelName])
        End Function
        Public Shared Function [CheckedOutOptionsPanelName](ParamArray args As Object()) As String
            Return NameOf([CheckedOutOptionsPanelName])
        End Function
        Public Shared Function [CheckinOptionsStep](ParamArray args As Object()) As String
            Return NameOf([CheckinOptionsStep])
        End Function
        Public Shared Function [ClassNameText](ParamArray args As Object()) As String
            Return NameOf([ClassNameText])
        End Function
        Public Shared Function [ClearGridProcess](ParamArray args As Object()) As String
            Return NameOf([ClearGridProcess])
        End Function
        Public Shared Function [ClearImportItemsText](ParamArray args As Object()) As String
            Return NameOf([ClearImportItemsText])
        End Function
        Public Shared Function [ClearImportItemsText1](ParamArray args As Object()) As String
            Return NameOf([ClearImportItemsText1])
        End Function
        Public Shared Function [ClearImportItemsText2](ParamArray args As Object()) As String
            Return NameOf([ClearImportItemsText2])
        End Function
        Public Shared Function [ClearItemsViewProcessText](ParamArray args As Object()) As String
            Return NameOf([ClearItemsViewProcessText])
        End Function
        Public Shared Function [ClearPreviewProcessText](ParamArray args As Object()) As String
            Return NameOf([ClearPreviewProcessText])
        End Function
        Public Shared Function [ClearProfilesErrorMessage](ParamArray args As Object()) As String
            Return NameOf([ClearProfilesErrorMessage])
        End Function
        Public Shared Function [ClearReviewMessageText](ParamArray args As Object()) As String
            Return NameOf([ClearReviewMessageText])
        End Function
        Public Shared Function [ClearSourceCaptionText](ParamArray args As Object()) As String
            Return NameOf([ClearSourceCaptionText])
        End Function
        Public Shared Function [ClearSourceMessageText](ParamArray args As Object()) As String
            Return NameOf([ClearSourceMessageText])
        End Function
        Public Shared Function [ClearingGridStatus](ParamArray args As Object()) As String
            Return NameOf([ClearingGridStatus])
        End Function
        Public Shared Function [ClipboardTab](ParamArray args As Object()) As String
            Return NameOf([ClipboardTab])
        End Function
        Public Shared Function [ClosingBrace_](ParamArray args As Object()) As String
            Return NameOf([ClosingBrace_])
        End Function
        Public Shared Function [ColDirectoryCaption](ParamArray args As Object()) As String
            Return NameOf([ColDirectoryCaption])
        End Function
        Public Shared Function [ColLogDirectoryHeader](ParamArray args As Object()) As String
            Return NameOf([ColLogDirectoryHeader])
        End Function
        Public Shared Function [ColTargetLocationColumnCaption](ParamArray args As Object()) As String
            Return NameOf([ColTargetLocationColumnCaption])
        End Function
        Public Shared Function [Colon_](ParamArray args As Object()) As String
            Return NameOf([Colon_])
        End Function
        Public Shared Function [ColorListDrawItemMethod](ParamArray args As Object()) As String
            Return NameOf([ColorListDrawItemMethod])
        End Function
        Public Shared Function [ColorLoadFailedMessage](ParamArray args As Object()) As String
            Return NameOf([ColorLoadFailedMessage])
        End Function
        Public Shared Function [ColorLogMethod](ParamArray args As Object()) As String
            Return NameOf([ColorLogMethod])
        End Function
        Public Shared Function [ColorLogSource](ParamArray args As Object()) As String
            Return NameOf([ColorLogSource])
        End Function
        Public Shared Function [ColorParseFailedMessage](ParamArray args As Object()) As String
            Return NameOf([ColorParseFailedMessage])
        End Function
        Public Shared Function [ColorSelectFailedMessage](ParamArray args As Object()) As String
            Return NameOf([ColorSelectFailedMessage])
        End Function
        Public Shared Function [ColumnApprovalStatus](ParamArray args As Object()) As String
            Return NameOf([ColumnApprovalStatus])
        End Function
        Public Shared Function [ColumnApproverComments](ParamArray args As Object()) As String
            Return NameOf([ColumnApproverComments])
        End Function
        Public Shared Function [ColumnCheckInComments](ParamArray args As Object()) As String
            Return NameOf([ColumnCheckInComments])
        End Function
        Public Shared Function [ColumnCreated](ParamArray args As Object()) As String
            Return NameOf([ColumnCreated])
        End Function
        Public Shared Function [ColumnCreatedBy](ParamArray args As Object()) As String
            Return NameOf([ColumnCreatedBy])
        End Function
        Public Shared Function [ColumnFileContentType](ParamArray args As Object()) As String
            Return NameOf([ColumnFileContentType])
        End Function
        Public Shared Function [ColumnFileName](ParamArray args As Object()) As String
            Return NameOf([ColumnFileName])
        End Function
        Public Shared Function [ColumnFolderContentType](ParamArray args As Object()) As String
            Return NameOf([ColumnFolderContentType])
        End Function
        Public Shared Function [ColumnLineBreak](ParamArray args As Object()) As String
            Return NameOf([ColumnLineBreak])
        End Function
        Public Shared Function [ColumnListLogSource](ParamArray args As Object()) As String
            Return NameOf([ColumnListLogSource])
        End Function
        Public Shared Function [ColumnListSeparator](ParamArray args As Object()) As String
            Return NameOf([ColumnListSeparator])
        End Function
        Public Shared Function [ColumnMapping](ParamArray args As Object()) As String
            Return NameOf([ColumnMapping])
        End Function
        Public Shared Function [ColumnMappingCaption](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingCaption])
        End Function
        Public Shared Function [ColumnMappingComboName](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingComboName])
        End Function
        Public Shared Function [ColumnMappingConfigPath](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingConfigPath])
        End Function
        Public Shared Function [ColumnMappingContainerName](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingContainerName])
        End Function
        Public Shared Function [ColumnMappingDescription](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingDescription])
        End Function
        Public Shared Function [ColumnMappingFolder](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingFolder])
        End Function
        Public Shared Function [ColumnMappingLogSource](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingLogSource])
        End Function
        Public Shared Function [ColumnMappingPanelName](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingPanelName])
        End Function
        Public Shared Function [ColumnMappingSettingsSource](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingSettingsSource])
        End Function
        Public Shared Function [ColumnMappingStep](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingStep])
        End Function
        Public Shared Function [ColumnMappingTemplateSource](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingTemplateSource])
        End Function
        Public Shared Function [ColumnMappingTitle](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingTitle])
        End Function
        Public Shared Function [ColumnMappingViewName](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingViewName])
        End Function
        Public Shared Function [ColumnModified](ParamArray args As Object()) As String
            Return NameOf([ColumnModified])
        End Function
        Public Shared Function [ColumnModifiedBy](ParamArray args As Object()) As String
            Return NameOf([ColumnModifiedBy])
        End Function
        Public Shared Function [ColumnModifiedLabel](ParamArray args As Object()) As String
            Return NameOf([ColumnModifiedLabel])
        End Function
        Public Shared Function [ColumnName](ParamArray args As Object()) As String
            Return NameOf([ColumnName])
        End Function
        Public Shared Function [ColumnSize](ParamArray args As Object()) As String
            Return NameOf([ColumnSize])
        End Function
        Public Shared Function [ColumnStatus](ParamArray args As Object()) As String
            Return NameOf([ColumnStatus])
        End Function
        Public Shared Function [ColumnsMapping](ParamArray args As Object()) As String
            Return NameOf([ColumnsMapping])
        End Function
        Public Shared Function [ColumnsTitle](ParamArray args As Object()) As String
            Return NameOf([ColumnsTitle])
        End Function
        Public Shared Function [CommentTextFind1](ParamArray args As Object()) As String
            Return NameOf([CommentTextFind1])
        End Function
        Public Shared Function [CommentTextFind2](ParamArray args As Object()) As String
            Return NameOf([CommentTextFind2])
        End Function
        Public Shared Function [CommentTextReplace1](ParamArray args As Object()) As String
            Return NameOf([CommentTextReplace1])
        End Function
        Public Shared Function [CommentTextReplace2](ParamArray args As Object()) As String
            Return NameOf([CommentTextReplace2])
        End Function
        Public Shared Function [CompletedColumn](ParamArray args As Object()) As String
            Return NameOf([CompletedColumn])
        End Function
        Public Shared Function [ComponentName](ParamArray args As Object()) As String
            Return NameOf([ComponentName])
        End Function
        Public Shared Function [ComputerDummyKey](ParamArray args As Object()) As String
            Return NameOf([ComputerDummyKey])
        End Function
        Public Shared Function [ComputerDummyText](ParamArray args As Object()) As String
            Return NameOf([ComputerDummyText])
        End Function
        Public Shared Function [ComputerKey](ParamArray args As Object()) As String
            Return NameOf([ComputerKey])
        End Function
        Public Shared Function [ComputerPathPrefix](ParamArray args As Object()) As String
            Return NameOf([ComputerPathPrefix])
        End Function
        Public Shared Function [ComputerText](ParamArray args As Object()) As String
            Return NameOf([ComputerText])
        End Function
        Public Shared Function [ConfigPath](ParamArray args As Object()) As String
            Return NameOf([ConfigPath])
        End Function
        Public Shared Function [ConfirmRemoveProfilesMessage](ParamArray args As Object()) As String
            Return NameOf([ConfirmRemoveProfilesMessage])
        End Function
        Public Shared Function [ConstantMappingFileName](ParamArray args As Object()) As String
            Return NameOf([ConstantMappingFileName])
        End Function
        Public Shared Function [ContainerName](ParamArray args As Object()) As String
            Return NameOf([ContainerName])
        End Function
        Public Shared Function [ContentApprovalStatusKey](ParamArray args As Object()) As String
            Return NameOf([ContentApprovalStatusKey])
        End Function
        Public Shared Function [ContentSizeKey](ParamArray args As Object()) As String
            Return NameOf([ContentSizeKey])
        End Function
        Public Shared Function [ContentSizeName](ParamArray args As Object()) As String
            Return NameOf([ContentSizeName])
        End Function
        Public Shared Function [ContentType](ParamArray args As Object()) As String
            Return NameOf([ContentType])
        End Function
        Public Shared Function [ContentTypeMappingError](ParamArray args As Object()) As String
            Return NameOf([ContentTypeMappingError])
        End Function
        Public Shared Function [ControlPanelName](ParamArray args As Object()) As String
            Return NameOf([ControlPanelName])
        End Function
        Public Shared Function [ControlPanelPath](ParamArray args As Object()) As String
            Return NameOf([ControlPanelPath])
        End Function
        Public Shared Function [ControlPanelPath2](ParamArray args As Object()) As String
            Return NameOf([ControlPanelPath2])
        End Function
        Public Shared Function [ConversionErrorCategory](ParamArray args As Object()) As String
            Return NameOf([ConversionErrorCategory])
        End Function
        Public Shared Function [CreateHtmlContentError](ParamArray args As Object()) As String
            Return NameOf([CreateHtmlContentError])
        End Function
        Public Shared Function [CreateNewFileAffixRequiredMessage](ParamArray args As Object()) As String
            Return NameOf([CreateNewFileAffixRequiredMessage])
        End Function
        Public Shared Function [CreateNewFileRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([CreateNewFileRadioButtonName])
        End Function
        Public Shared Function [CreateNewFileRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([CreateNewFileRadioButtonText])
        End Function
        Public Shared Function [CreateNewVersionRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([CreateNewVersionRadioButtonName])
        End Function
        Public Shared Function [CreateNewVersionRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([CreateNewVersionRadioButtonText])
        End Function
        Public Shared Function [CreateRootFolderKey](ParamArray args As Object()) As String
            Return NameOf([CreateRootFolderKey])
        End Function
        Public Shared Function [CreateRootFolderName](ParamArray args As Object()) As String
            Return NameOf([CreateRootFolderName])
        End Function
        Public Shared Function [CreatedByError](ParamArray args As Object()) As String
            Return NameOf([CreatedByError])
        End Function
        Public Shared Function [CreatedByMappingError](ParamArray args As Object()) As String
            Return NameOf([CreatedByMappingError])
        End Function
        Public Shared Function [CredentialsPageName](ParamArray args As Object()) As String
            Return NameOf([CredentialsPageName])
        End Function
        Public Shared Function [CredentialsStep](ParamArray args As Object()) As String
            Return NameOf([CredentialsStep])
        End Function
        Public Shared Function [CredentialsWizardStep](ParamArray args As Object()) As String
            Return NameOf([CredentialsWizardStep])
        End Function
        Public Shared Function [CsidlPathLabel](ParamArray args As Object()) As String
            Return NameOf([CsidlPathLabel])
        End Function
        Public Shared Function [CsidlPrefix](ParamArray args As Object()) As String
            Return NameOf([CsidlPrefix])
        End Function
        Public Shared Function [CurrentUserCheckedOutGroupBoxName](ParamArray args As Object()) As String
            Return NameOf([CurrentUserCheckedOutGroupBoxName])
        End Function
        Public Shared Function [CurrentUserCheckedOutGroupBoxText](ParamArray args As Object()) As String
            Return NameOf([CurrentUserCheckedOutGroupBoxText])
        End Function
        Public Shared Function [CustomFunctionGroup](ParamArray args As Object()) As String
            Return NameOf([CustomFunctionGroup])
        End Function
        Public Shared Function [CustomMappingUpgradationFailed](ParamArray args As Object()) As String
            Return NameOf([CustomMappingUpgradationFailed])
        End Function
        Public Shared Function [CustomPropertiesGroup](ParamArray args As Object()) As String
            Return NameOf([CustomPropertiesGroup])
        End Function
        Public Shared Function [DELETE_FILE_AFTER](ParamArray args As Object()) As String
            Return NameOf([DELETE_FILE_AFTER])
        End Function
        Public Shared Function [DELETE_FILE_ALREADY_EXISTS](ParamArray args As Object()) As String
            Return NameOf([DELETE_FILE_ALREADY_EXISTS])
        End Function
        Public Shared Function [DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([DESCRIPTION])
        End Function
        Public Shared Function [Daily](ParamArray args As Object()) As String
            Return NameOf([Daily])
        End Function
        Public Shared Function [DailyTaskName](ParamArray args As Object()) As String
            Return NameOf([DailyTaskName])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn1Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn1Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn2Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn2Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn3Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn3Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn4Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn4Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn5Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn5Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn6Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn6Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn7Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn7Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn8Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn8Name])
        End Function
        Public Shared Function [DataGridViewTextBoxColumn9Name](ParamArray args As Object()) As String
            Return NameOf([DataGridViewTextBoxColumn9Name])
        End Function
        Public Shared Function [DataSource](ParamArray args As Object()) As String
            Return NameOf([DataSource])
        End Function
        Public Shared Function [DateColumnTag](ParamArray args As Object()) As String
            Return NameOf([DateColumnTag])
        End Function
        Public Shared Function [DateMappingOption1](ParamArray args As Object()) As String
            Return NameOf([DateMappingOption1])
        End Function
        Public Shared Function [DateMappingOption5](ParamArray args As Object()) As String
            Return NameOf([DateMappingOption5])
        End Function
        Public Shared Function [DateSeparator](ParamArray args As Object()) As String
            Return NameOf([DateSeparator])
        End Function
        Public Shared Function [DateTimeFormat](ParamArray args As Object()) As String
            Return NameOf([DateTimeFormat])
        End Function
        Public Shared Function [DayOfWeekSeparator](ParamArray args As Object()) As String
            Return NameOf([DayOfWeekSeparator])
        End Function
        Public Shared Function [DayText](ParamArray args As Object()) As String
            Return NameOf([DayText])
        End Function
        Public Shared Function [DaysText](ParamArray args As Object()) As String
            Return NameOf([DaysText])
        End Function
        Public Shared Function [DefaultColorFailedMessage](ParamArray args As Object()) As String
            Return NameOf([DefaultColorFailedMessage])
        End Function
        Public Shared Function [DefaultColorName](ParamArray args As Object()) As String
            Return NameOf([DefaultColorName])
        End Function
        Public Shared Function [DefaultColumnMappingName](ParamArray args As Object()) As String
            Return NameOf([DefaultColumnMappingName])
        End Function
        Public Shared Function [DefaultFileNameProperty](ParamArray args As Object()) As String
            Return NameOf([DefaultFileNameProperty])
        End Function
        Public Shared Function [DefaultFontName](ParamArray args As Object()) As String
            Return NameOf([DefaultFontName])
        End Function
        Public Shared Function [DefaultKey](ParamArray args As Object()) As String
            Return NameOf([DefaultKey])
        End Function
        Public Shared Function [DefaultMappingTag](ParamArray args As Object()) As String
            Return NameOf([DefaultMappingTag])
        End Function
        Public Shared Function [DefaultProfileItem](ParamArray args As Object()) As String
            Return NameOf([DefaultProfileItem])
        End Function
        Public Shared Function [DefaultProfileName](ParamArray args As Object()) As String
            Return NameOf([DefaultProfileName])
        End Function
        Public Shared Function [DefaultReadPermissionName](ParamArray args As Object()) As String
            Return NameOf([DefaultReadPermissionName])
        End Function
        Public Shared Function [DefaultReadWritePermissionName](ParamArray args As Object()) As String
            Return NameOf([DefaultReadWritePermissionName])
        End Function
        Public Shared Function [DefaultString](ParamArray args As Object()) As String
            Return NameOf([DefaultString])
        End Function
        Public Shared Function [DefaultTemplateName](ParamArray args As Object()) As String
            Return NameOf([DefaultTemplateName])
        End Function
        Public Shared Function [DefaultText](ParamArray args As Object()) As String
            Return NameOf([DefaultText])
        End Function
        Public Shared Function [DefaultValueGotFocusError](ParamArray args As Object()) As String
            Return NameOf([DefaultValueGotFocusError])
        End Function
        Public Shared Function [DefaultValueHeaderText](ParamArray args As Object()) As String
            Return NameOf([DefaultValueHeaderText])
        End Function
        Public Shared Function [DefaultValueImageKey](ParamArray args As Object()) As String
            Return NameOf([DefaultValueImageKey])
        End Function
        Public Shared Function [DefaultValueKey](ParamArray args As Object()) As String
            Return NameOf([DefaultValueKey])
        End Function
        Public Shared Function [DefaultValuePlaceholder](ParamArray args As Object()) As String
            Return NameOf([DefaultValuePlaceholder])
        End Function
        Public Shared Function [DefaultValueToolTip](ParamArray args As Object()) As String
            Return NameOf([DefaultValueToolTip])
        End Function
        Public Shared Function [DeleteActivityFileLogMethod](ParamArray args As Object()) As String
            Return NameOf([DeleteActivityFileLogMethod])
        End Function
        Public Shared Function [DeleteProfileErrorMessage](ParamArray args As Object()) As String
            Return NameOf([DeleteProfileErrorMessage])
        End Function
        Public Shared Function [DeleteProfilesErrorMessage](ParamArray args As Object()) As String
            Return NameOf([DeleteProfilesErrorMessage])
        End Function
        Public Shared Function [DeleteTemplate](ParamArray args As Object()) As String
            Return NameOf([DeleteTemplate])
        End Function
        Public Shared Function [DeleteTemplate1](ParamArray args As Object()) As String
            Return NameOf([DeleteTemplate1])
        End Function
        Public Shared Function [DeleteTemplate2](ParamArray args As Object()) As String
            Return NameOf([DeleteTemplate2])
        End Function
        Public Shared Function [DeleteTemplateTitle](ParamArray args As Object()) As String
            Return NameOf([DeleteTemplateTitle])
        End Function
        Public Shared Function [DeletingProfilesStatus](ParamArray args As Object()) As String
            Return NameOf([DeletingProfilesStatus])
        End Function
        Public Shared Function [Delimiter](ParamArray args As Object()) As String
            Return NameOf([Delimiter])
        End Function
        Public Shared Function [DesktopKey](ParamArray args As Object()) As String
            Return NameOf([DesktopKey])
        End Function
        Public Shared Function [DesktopText](ParamArray args As Object()) As String
            Return NameOf([DesktopText])
        End Function
        Public Shared Function [DestinationCharacterColumn](ParamArray args As Object()) As String
            Return NameOf([DestinationCharacterColumn])
        End Function
        Public Shared Function [DestinationColumn](ParamArray args As Object()) As String
            Return NameOf([DestinationColumn])
        End Function
        Public Shared Function [DestinationColumnName](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnName])
        End Function
        Public Shared Function [DestinationDataColumn](ParamArray args As Object()) As String
            Return NameOf([DestinationDataColumn])
        End Function
        Public Shared Function [DestinationDataGridViewColumnName](ParamArray args As Object()) As String
            Return NameOf([DestinationDataGridViewColumnName])
        End Function
        Public Shared Function [DestinationDataPropertyName](ParamArray args As Object()) As String
            Return NameOf([DestinationDataPropertyName])
        End Function
        Public Shared Function [DestinationField](ParamArray args As Object()) As String
            Return NameOf([DestinationField])
        End Function
        Public Shared Function [DestinationGotFocusError](ParamArray args As Object()) As String
            Return NameOf([DestinationGotFocusError])
        End Function
        Public Shared Function [DestinationHeaderText](ParamArray args As Object()) As String
            Return NameOf([DestinationHeaderText])
        End Function
        Public Shared Function [DestinationKey](ParamArray args As Object()) As String
            Return NameOf([DestinationKey])
        End Function
        Public Shared Function [DestinationPanelName](ParamArray args As Object()) As String
            Return NameOf([DestinationPanelName])
        End Function
        Public Shared Function [DestinationRequiredMessage](ParamArray args As Object()) As String
            Return NameOf([DestinationRequiredMessage])
        End Function
        Public Shared Function [DestinationSplitterName](ParamArray args As Object()) As String
            Return NameOf([DestinationSplitterName])
        End Function
        Public Shared Function [DestinationTextChangedError](ParamArray args As Object()) As String
            Return NameOf([DestinationTextChangedError])
        End Function
        Public Shared Function [DestinationTitleLabelName](ParamArray args As Object()) As String
            Return NameOf([DestinationTitleLabelName])
        End Function
        Public Shared Function [DestinationTitleLabelText](ParamArray args As Object()) As String
            Return NameOf([DestinationTitleLabelText])
        End Function
        Public Shared Function [DestinationTitlePanelName](ParamArray args As Object()) As String
            Return NameOf([DestinationTitlePanelName])
        End Function
        Public Shared Function [DestinationTreeViewName](ParamArray args As Object()) As String
            Return NameOf([DestinationTreeViewName])
        End Function
        Public Shared Function [DestinationTreeViewUserToken](ParamArray args As Object()) As String
            Return NameOf([DestinationTreeViewUserToken])
        End Function
        Public Shared Function [DestinationURLTextBoxName](ParamArray args As Object()) As String
            Return NameOf([DestinationURLTextBoxName])
        End Function
        Public Shared Function [DestinationUserMappingsFolder](ParamArray args As Object()) As String
            Return NameOf([DestinationUserMappingsFolder])
        End Function
        Public Shared Function [DestinationViewMode](ParamArray args As Object()) As String
            Return NameOf([DestinationViewMode])
        End Function
        Public Shared Function [DetailLogGrid](ParamArray args As Object()) As String
            Return NameOf([DetailLogGrid])
        End Function
        Public Shared Function [DetailLogProgress](ParamArray args As Object()) As String
            Return NameOf([DetailLogProgress])
        End Function
        Public Shared Function [DeveloperReleasePathText](ParamArray args As Object()) As String
            Return NameOf([DeveloperReleasePathText])
        End Function
        Public Shared Function [DeveloperReleaseText](ParamArray args As Object()) As String
            Return NameOf([DeveloperReleaseText])
        End Function
        Public Shared Function [Directory](ParamArray args As Object()) As String
            Return NameOf([Directory])
        End Function
        Public Shared Function [DisableControlsText](ParamArray args As Object()) As String
            Return NameOf([DisableControlsText])
        End Function
        Public Shared Function [DisableStreamBufferingCheckBoxName](ParamArray args As Object()) As String
            Return NameOf([DisableStreamBufferingCheckBoxName])
        End Function
        Public Shared Function [DisableStreamBufferingCheckBoxText](ParamArray args As Object()) As String
            Return NameOf([DisableStreamBufferingCheckBoxText])
        End Function
        Public Shared Function [DisplayLogMethod](ParamArray args As Object()) As String
            Return NameOf([DisplayLogMethod])
        End Function
        Public Shared Function [DisplayMemberName](ParamArray args As Object()) As String
            Return NameOf([DisplayMemberName])
        End Function
        Public Shared Function [DisplaySizeDataPropertyName](ParamArray args As Object()) As String
            Return NameOf([DisplaySizeDataPropertyName])
        End Function
        Public Shared Function [DisplaySizeHeaderText](ParamArray args As Object()) As String
            Return NameOf([DisplaySizeHeaderText])
        End Function
        Public Shared Function [DisplaySizeName](ParamArray args As Object()) As String
            Return NameOf([DisplaySizeName])
        End Function
        Public Shared Function [DocumentEntryDetailsSaveError](ParamArray args As Object()) As String
            Return NameOf([DocumentEntryDetailsSaveError])
        End Function
        Public Shared Function [DocumentTypeUniqueKey](ParamArray args As Object()) As String
            Return NameOf([DocumentTypeUniqueKey])
        End Function
        Public Shared Function [DocumentValueOption](ParamArray args As Object()) As String
            Return NameOf([DocumentValueOption])
        End Function
        Public Shared Function [DocumentsDummyKey](ParamArray args As Object()) As String
            Return NameOf([DocumentsDummyKey])
        End Function
        Public Shared Function [DocumentsDummyText](ParamArray args As Object()) As String
            Return NameOf([DocumentsDummyText])
        End Function
        Public Shared Function [DocumentsKey](ParamArray args As Object()) As String
            Return NameOf([DocumentsKey])
        End Function
        Public Shared Function [DocumentsText](ParamArray args As Object()) As String
            Return NameOf([DocumentsText])
        End Function
        Public Shared Function [DoesIncludeColumn](ParamArray args As Object()) As String
            Return NameOf([DoesIncludeColumn])
        End Function
        Public Shared Function [DomainListItemFormat](ParamArray args As Object()) As String
            Return NameOf([DomainListItemFormat])
        End Function
        Public Shared Function [DomainMapping](ParamArray args As Object()) As String
            Return NameOf([DomainMapping])
        End Function
        Public Shared Function [DomainMappingsFolder](ParamArray args As Object()) As String
            Return NameOf([DomainMappingsFolder])
        End Function
        Public Shared Function [DomainMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([DomainMappingsGroupName])
        End Function
        Public Shared Function [DomainSeparator](ParamArray args As Object()) As String
            Return NameOf([DomainSeparator])
        End Function
        Public Shared Function [DomainUserSeparator](ParamArray args As Object()) As String
            Return NameOf([DomainUserSeparator])
        End Function
        Public Shared Function [DomainVariableName](ParamArray args As Object()) As String
            Return NameOf([DomainVariableName])
        End Function
        Public Shared Function [DomainsMapping](ParamArray args As Object()) As String
            Return NameOf([DomainsMapping])
        End Function
        Public Shared Function [DonotOverwriteFileRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([DonotOverwriteFileRadioButtonName])
        End Function
        Public Shared Function [DonotOverwriteFileRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([DonotOverwriteFileRadioButtonText])
        End Function
        Public Shared Function [Dot](ParamArray args As Object()) As String
            Return NameOf([Dot])
        End Function
        Public Shared Function [DownloadFileCount_](ParamArray args As Object()) As String
            Return NameOf([DownloadFileCount_])
        End Function
        Public Shared Function [DownloadFileCount_Lib](ParamArray args As Object()) As String
            Return NameOf([DownloadFileCount_Lib])
        End Function
        Public Shared Function [DownloadFileSize_Count](ParamArray args As Object()) As String
            Return NameOf([DownloadFileSize_Count])
        End Function
        Public Shared Function [DownloadFileSize_Count_Lib](ParamArray args As Object()) As String
            Return NameOf([DownloadFileSize_Count_Lib])
        End Function
        Public Shared Function [DownloadFileSize_Lib](ParamArray args As Object()) As String
            Return NameOf([DownloadFileSize_Lib])
        End Function
        Public Shared Function [DownloadRecordFile_Count](ParamArray args As Object()) As String
            Return NameOf([DownloadRecordFile_Count])
        End Function
        Public Shared Function [DummyIconKey](ParamArray args As Object()) As String
            Return NameOf([DummyIconKey])
        End Function
        Public Shared Function [DummyImageKey](ParamArray args As Object()) As String
            Return NameOf([DummyImageKey])
        End Function
        Public Shared Function [DummyNodeText](ParamArray args As Object()) As String
            Return NameOf([DummyNodeText])
        End Function
        Public Shared Function [DummyText](ParamArray args As Object()) As String
            Return NameOf([DummyText])
        End Function
        Public Shared Function [DuplicateDestinationMessage](ParamArray args As Object()) As String
            Return NameOf([DuplicateDestinationMessage])
        End Function
        Public Shared Function [DuplicateDestinationMessageEnd](ParamArray args As Object()) As String
            Return NameOf([DuplicateDestinationMessageEnd])
        End Function
        Public Shared Function [DuplicateMappingErrorSource](ParamArray args As Object()) As String
            Return NameOf([DuplicateMappingErrorSource])
        End Function
        Public Shared Function [EXCEL](ParamArray args As Object()) As String
            Return NameOf([EXCEL])
        End Function
        Public Shared Function [EXCEL_MENU_ITEM_NAME](ParamArray args As Object()) As String
            Return NameOf([EXCEL_MENU_ITEM_NAME])
        End Function
        Public Shared Function [EmptyCountValue](ParamArray args As Object()) As String
            Return NameOf([EmptyCountValue])
        End Function
        Public Shared Function [EmptyKey](ParamArray args As Object()) As String
            Return NameOf([EmptyKey])
        End Function
        Public Shared Function [EmptyName](ParamArray args As Object()) As String
            Return NameOf([EmptyName])
        End Function
        Public Shared Function [EmptyTaskNameMessage](ParamArray args As Object()) As String
            Return NameOf([EmptyTaskNameMessage])
        End Function
        Public Shared Function [EndingText](ParamArray args As Object()) As String
            Return NameOf([EndingText])
        End Function
        Public Shared Function [ErrorCaption](ParamArray args As Object()) As String
            Return NameOf([ErrorCaption])
        End Function
        Public Shared Function [ErrorCategory](ParamArray args As Object()) As String
            Return NameOf([ErrorCategory])
        End Function
        Public Shared Function [ErrorCodeOp](ParamArray args As Object()) As String
            Return NameOf([ErrorCodeOp])
        End Function
        Public Shared Function [ErrorListViewName](ParamArray args As Object()) As String
            Return NameOf([ErrorListViewName])
        End Function
        Public Shared Function [ErrorLogComponentName](ParamArray args As Object()) As String
            Return NameOf([ErrorLogComponentName])
        End Function
        Public Shared Function [ErrorLogContext](ParamArray args As Object()) As String
            Return NameOf([ErrorLogContext])
        End Function
        Public Shared Function [ErrorLogMessageFormat](ParamArray args As Object()) As String
            Return NameOf([ErrorLogMessageFormat])
        End Function
        Public Shared Function [ErrorLogSource](ParamArray args As Object()) As String
            Return NameOf([ErrorLogSource])
        End Function
        Public Shared Function [ErrorReimportMode](ParamArray args As Object()) As String
            Return NameOf([ErrorReimportMode])
        End Function
        Public Shared Function [ErrorTitle](ParamArray args As Object()) As String
            Return NameOf([ErrorTitle])
        End Function
        Public Shared Function [ErrorbtnNewMapping](ParamArray args As Object()) As String
            Return NameOf([ErrorbtnNewMapping])
        End Function
        Public Shared Function [ErrorsColumn](ParamArray args As Object()) As String
            Return NameOf([ErrorsColumn])
        End Function
        Public Shared Function [ErrorsField](ParamArray args As Object()) As String
            Return NameOf([ErrorsField])
        End Function
        Public Shared Function [EveryText](ParamArray args As Object()) As String
            Return NameOf([EveryText])
        End Function
        Public Shared Function [ExceptionSortGrid](ParamArray args As Object()) As String
            Return NameOf([ExceptionSortGrid])
        End Function
        Public Shared Function [ExceptionSortGridDetails](ParamArray args As Object()) As String
            Return NameOf([ExceptionSortGridDetails])
        End Function
        Public Shared Function [ExceptionSubjectAddNodeToTree](ParamArray args As Object()) As String
            Return NameOf([ExceptionSubjectAddNodeToTree])
        End Function
        Public Shared Function [ExceptionTextAddTemplate](ParamArray args As Object()) As String
            Return NameOf([ExceptionTextAddTemplate])
        End Function
        Public Shared Function [ExceptionTextStartProcess](ParamArray args As Object()) As String
            Return NameOf([ExceptionTextStartProcess])
        End Function
        Public Shared Function [ExceptionthreadSubjectDeleteNodes](ParamArray args As Object()) As String
            Return NameOf([ExceptionthreadSubjectDeleteNodes])
        End Function
        Public Shared Function [ExceptionthreadSubjectStartProcess](ParamArray args As Object()) As String
            Return NameOf([ExceptionthreadSubjectStartProcess])
        End Function
        Public Shared Function [ExcludedTaskKind](ParamArray args As Object()) As String
            Return NameOf([ExcludedTaskKind])
        End Function
        Public Shared Function [ExcludedTaskKindAlternate](ParamArray args As Object()) As String
            Return NameOf([ExcludedTaskKindAlternate])
        End Function
        Public Shared Function [ExistingMappedDomainInfo1](ParamArray args As Object()) As String
            Return NameOf([ExistingMappedDomainInfo1])
        End Function
        Public Shared Function [ExistingMappedDomainInfo2](ParamArray args As Object()) As String
            Return NameOf([ExistingMappedDomainInfo2])
        End Function
        Public Shared Function [FOLDER_BROWSER_BTN_NAME](ParamArray args As Object()) As String
            Return NameOf([FOLDER_BROWSER_BTN_NAME])
        End Function
        Public Shared Function [FailSafeSettingsGroupBoxName](ParamArray args As Object()) As String
            Return NameOf([FailSafeSettingsGroupBoxName])
        End Function
        Public Shared Function [FailSafeSettingsGroupBoxText](ParamArray args As Object()) As String
            Return NameOf([FailSafeSettingsGroupBoxText])
        End Function
        Public Shared Function [FailedApplyingFolderApproval](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderApproval])
        End Function
        Public Shared Function [FailedApplyingFolderContentType](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderContentType])
        End Function
        Public Shared Function [FailedApplyingFolderCreatedBy](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderCreatedBy])
        End Function
        Public Shared Function [FailedApplyingFolderCreatedDate](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderCreatedDate])
        End Function
        Public Shared Function [FailedApplyingFolderModifiedBy](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderModifiedBy])
        End Function
        Public Shared Function [FailedApplyingFolderModifiedDate](ParamArray args As Object()) As String
            Return NameOf([FailedApplyingFolderModifiedDate])
        End Function
        Public Shared Function [FailedLoadingColumns](ParamArray args As Object()) As String
            Return NameOf([FailedLoadingColumns])
        End Function
        Public Shared Function [FailedReadingFolderApproval](ParamArray args As Object()) As String
            Return NameOf([FailedReadingFolderApproval])
        End Function
        Public Shared Function [FailedReadingFolderContentType](ParamArray args As Object()) As String
            Return NameOf([FailedReadingFolderContentType])
        End Function
        Public Shared Function [FailedReadingFolderCreatedBy](ParamArray args As Object()) As String
            Return NameOf([FailedReadingFolderCreatedBy])
        End Function
        Public Shared Function [FailedReadingFolderCreatedDate](ParamArray args As Object()) As String
            Return NameOf([FailedReadingFolderCreatedDate])
        End Function
        Public Shared Function [FailedReadingFolderModifiedBy](ParamArray args As Object()) As String
            Return NameOf([FailedReadingFolderModifiedBy])
        End Function
        Public Shared Function [FieldDefinedInMapping](ParamArray args As Object()) As String
            Return NameOf([FieldDefinedInMapping])
        End Function
        Public Shared Function [FieldSourceType1](ParamArray args As Object()) As String
            Return NameOf([FieldSourceType1])
        End Function
        Public Shared Function [FieldSourceType2](ParamArray args As Object()) As String
            Return NameOf([FieldSourceType2])
        End Function
        Public Shared Function [FileContentTypeKey](ParamArray args As Object()) As String
            Return NameOf([FileContentTypeKey])
        End Function
        Public Shared Function [FileCountSuffix_](ParamArray args As Object()) As String
            Return NameOf([FileCountSuffix_])
        End Function
        Public Shared Function [FileCreatedByKey](ParamArray args As Object()) As String
            Return NameOf([FileCreatedByKey])
        End Function
        Public Shared Function [FileFolderRulesStep](ParamArray args As Object()) As String
            Return NameOf([FileFolderRulesStep])
        End Function
        Public Shared Function [FileFolderRulesViewName](ParamArray args As Object()) As String
            Return NameOf([FileFolderRulesViewName])
        End Function
        Public Shared Function [FileImportStep](ParamArray args As Object()) As String
            Return NameOf([FileImportStep])
        End Function
        Public Shared Function [FileItemLogMethod](ParamArray args As Object()) As String
            Return NameOf([FileItemLogMethod])
        End Function
        Public Shared Function [FileModifiedByKey](ParamArray args As Object()) As String
            Return NameOf([FileModifiedByKey])
        End Function
        Public Shared Function [FileModifiedDateKey](ParamArray args As Object()) As String
            Return NameOf([FileModifiedDateKey])
        End Function
        Public Shared Function [FileNameColumnName](ParamArray args As Object()) As String
            Return NameOf([FileNameColumnName])
        End Function
        Public Shared Function [FileOptionTitleLabelName](ParamArray args As Object()) As String
            Return NameOf([FileOptionTitleLabelName])
        End Function
        Public Shared Function [FileOptionTitleLabelText](ParamArray args As Object()) As String
            Return NameOf([FileOptionTitleLabelText])
        End Function
        Public Shared Function [FileOptionsPanelName](ParamArray args As Object()) As String
            Return NameOf([FileOptionsPanelName])
        End Function
        Public Shared Function [FileOptionsStep](ParamArray args As Object()) As String
            Return NameOf([FileOptionsStep])
        End Function
        Public Shared Function [FileOptionsViewDescription](ParamArray args As Object()) As String
            Return NameOf([FileOptionsViewDescription])
        End Function
        Public Shared Function [FileOptionsViewName](ParamArray args As Object()) As String
            Return NameOf([FileOptionsViewName])
        End Function
        Public Shared Function [FileOptionsViewTitle](ParamArray args As Object()) As String
            Return NameOf([FileOptionsViewTitle])
        End Function
        Public Shared Function [FilePropertiesGroup](ParamArray args As Object()) As String
            Return NameOf([FilePropertiesGroup])
        End Function
        Public Shared Function [FilePropertyName00](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName00])
        End Function
        Public Shared Function [FilePropertyName02](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName02])
        End Function
        Public Shared Function [FilePropertyName03](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName03])
        End Function
        Public Shared Function [FilePropertyName04](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName04])
        End Function
        Public Shared Function [FilePropertyName05](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName05])
        End Function
        Public Shared Function [FilePropertyName06](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName06])
        End Function
        Public Shared Function [FilePropertyName07](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName07])
        End Function
        Public Shared Function [FilePropertyName08](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName08])
        End Function
        Public Shared Function [FilePropertyName09](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName09])
        End Function
        Public Shared Function [FilePropertyName10](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName10])
        End Function
        Public Shared Function [FilePropertyName11](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName11])
        End Function
        Public Shared Function [FilePropertyName12](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName12])
        End Function
        Public Shared Function [FilePropertyName13](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName13])
        End Function
        Public Shared Function [FilePropertyName14](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName14])
        End Function
        Public Shared Function [FilePropertyName15](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName15])
        End Function
        Public Shared Function [FilePropertyName16](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName16])
        End Function
        Public Shared Function [FilePropertyName17](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName17])
        End Function
        Public Shared Function [FilePropertyName18](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName18])
        End Function
        Public Shared Function [FilePropertyName19](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName19])
        End Function
        Public Shared Function [FilePropertyName20](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName20])
        End Function
        Public Shared Function [FilePropertyName21](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName21])
        End Function
        Public Shared Function [FilePropertyName22](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName22])
        End Function
        Public Shared Function [FilePropertyName23](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName23])
        End Function
        Public Shared Function [FilePropertyName24](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName24])
        End Function
        Public Shared Function [FilePropertyName25](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName25])
        End Function
        Public Shared Function [FilePropertyName26](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName26])
        End Function
        Public Shared Function [FilePropertyName27](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName27])
        End Function
        Public Shared Function [FilePropertyName28](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName28])
        End Function
        Public Shared Function [FilePropertyName29](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName29])
        End Function
        Public Shared Function [FilePropertyName30](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName30])
        End Function
        Public Shared Function [FilePropertyName31](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName31])
        End Function
        Public Shared Function [FilePropertyName32](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName32])
        End Function
        Public Shared Function [FilePropertyName33](ParamArray args As Object()) As String
            Return NameOf([FilePropertyName33])
        End Function
        Public Shared Function [FileSizeColumnText](ParamArray args As Object()) As String
            Return NameOf([FileSizeColumnText])
        End Function
        Public Shared Function [FileSizeText](ParamArray args As Object()) As String
            Return NameOf([FileSizeText])
        End Function
        Public Shared Function [FileSize_](ParamArray args As Object()) As String
            Return NameOf([FileSize_])
        End Function
        Public Shared Function [FileSize_File](ParamArray args As Object()) As String
            Return NameOf([FileSize_File])
        End Function
        Public Shared Function [FileTypeColumnText](ParamArray args As Object()) As String
            Return NameOf([FileTypeColumnText])
        End Function
        Public Shared Function [FilesKey](ParamArray args As Object()) As String
            Return NameOf([FilesKey])
        End Function
        Public Shared Function [FilesPageDescription](ParamArray args As Object()) As String
            Return NameOf([FilesPageDescription])
        End Function
        Public Shared Function [FolderCreatedByUniqueKey](ParamArray args As Object()) As String
            Return NameOf([FolderCreatedByUniqueKey])
        End Function
        Public Shared Function [FolderCreatedDateUniqueKey](ParamArray args As Object()) As String
            Return NameOf([FolderCreatedDateUniqueKey])
        End Function
        Public Shared Function [FolderDownloadFileCount](ParamArray args As Object()) As String
            Return NameOf([FolderDownloadFileCount])
        End Function
        Public Shared Function [FolderModifiedByUniqueKey](ParamArray args As Object()) As String
            Return NameOf([FolderModifiedByUniqueKey])
        End Function
        Public Shared Function [FolderModifiedDateUniqueKey](ParamArray args As Object()) As String
            Return NameOf([FolderModifiedDateUniqueKey])
        End Function
        Public Shared Function [FolderNameError](ParamArray args As Object()) As String
            Return NameOf([FolderNameError])
        End Function
        Public Shared Function [FolderNameKey](ParamArray args As Object()) As String
            Return NameOf([FolderNameKey])
        End Function
        Public Shared Function [FolderNameMappingError](ParamArray args As Object()) As String
            Return NameOf([FolderNameMappingError])
        End Function
        Public Shared Function [FolderStructureColumnName](ParamArray args As Object()) As String
            Return NameOf([FolderStructureColumnName])
        End Function
        Public Shared Function [FolderStructureDefault](ParamArray args As Object()) As String
            Return NameOf([FolderStructureDefault])
        End Function
        Public Shared Function [FolderStructureFlatten](ParamArray args As Object()) As String
            Return NameOf([FolderStructureFlatten])
        End Function
        Public Shared Function [FolderStructureNone](ParamArray args As Object()) As String
            Return NameOf([FolderStructureNone])
        End Function
        Public Shared Function [FolderStructurePreserve](ParamArray args As Object()) As String
            Return NameOf([FolderStructurePreserve])
        End Function
        Public Shared Function [FolderStructureRootOnly](ParamArray args As Object()) As String
            Return NameOf([FolderStructureRootOnly])
        End Function
        Public Shared Function [FolderStructureWithEmptyFolders](ParamArray args As Object()) As String
            Return NameOf([FolderStructureWithEmptyFolders])
        End Function
        Public Shared Function [FolderTraversalColumnName](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalColumnName])
        End Function
        Public Shared Function [FolderTraversalKey](ParamArray args As Object()) As String
            Return NameOf([FolderTraversalKey])
        End Function
        Public Shared Function [FolderUploadFileCount](ParamArray args As Object()) As String
            Return NameOf([FolderUploadFileCount])
        End Function
        Public Shared Function [FoldersKey](ParamArray args As Object()) As String
            Return NameOf([FoldersKey])
        End Function
        Public Shared Function [FontFamilyName](ParamArray args As Object()) As String
            Return NameOf([FontFamilyName])
        End Function
        Public Shared Function [FontName](ParamArray args As Object()) As String
            Return NameOf([FontName])
        End Function
        Public Shared Function [FontResources_ColorStringBlack](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringBlack])
        End Function
        Public Shared Function [FontResources_ColorStringBlue](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringBlue])
        End Function
        Public Shared Function [FontResources_ColorStringCyan](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringCyan])
        End Function
        Public Shared Function [FontResources_ColorStringFuchsia](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringFuchsia])
        End Function
        Public Shared Function [FontResources_ColorStringGray](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringGray])
        End Function
        Public Shared Function [FontResources_ColorStringGreen](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringGreen])
        End Function
        Public Shared Function [FontResources_ColorStringLime](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringLime])
        End Function
        Public Shared Function [FontResources_ColorStringMaroon](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringMaroon])
        End Function
        Public Shared Function [FontResources_ColorStringNavy](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringNavy])
        End Function
        Public Shared Function [FontResources_ColorStringOlive](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringOlive])
        End Function
        Public Shared Function [FontResources_ColorStringOrange](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringOrange])
        End Function
        Public Shared Function [FontResources_ColorStringPurple](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringPurple])
        End Function
        Public Shared Function [FontResources_ColorStringRed](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringRed])
        End Function
        Public Shared Function [FontResources_ColorStringTeal](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringTeal])
        End Function
        Public Shared Function [FontResources_ColorStringWhite](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringWhite])
        End Function
        Public Shared Function [FontResources_ColorStringYellow](ParamArray args As Object()) As String
            Return NameOf([FontResources_ColorStringYellow])
        End Function
        Public Shared Function [ForDurationText](ParamArray args As Object()) As String
            Return NameOf([ForDurationText])
        End Function
        Public Shared Function [FormLoadLogMethod](ParamArray args As Object()) As String
            Return NameOf([FormLoadLogMethod])
        End Function
        Public Shared Function [FormLoadLogSource](ParamArray args As Object()) As String
            Return NameOf([FormLoadLogSource])
        End Function
        Public Shared Function [FormName](ParamArray args As Object()) As String
            Return NameOf([FormName])
        End Function
        Public Shared Function [FormText](ParamArray args As Object()) As String
            Return NameOf([FormText])
        End Function
        Public Shared Function [FormatAccountItem](ParamArray args As Object()) As String
            Return NameOf([FormatAccountItem])
        End Function
        Public Shared Function [FormatPrefixAndSuffix](ParamArray args As Object()) As String
            Return NameOf([FormatPrefixAndSuffix])
        End Function
        Public Shared Function [FormatWithAffix](ParamArray args As Object()) As String
            Return NameOf([FormatWithAffix])
        End Function
        Public Shared Function [Friday](ParamArray args As Object()) As String
            Return NameOf([Friday])
        End Function
        Public Shared Function [FromText](ParamArray args As Object()) As String
            Return NameOf([FromText])
        End Function
        Public Shared Function [FunctionBuilderError](ParamArray args As Object()) As String
            Return NameOf([FunctionBuilderError])
        End Function
        Public Shared Function [GOButtonName](ParamArray args As Object()) As String
            Return NameOf([GOButtonName])
        End Function
        Public Shared Function [GROUPBOX_TWO](ParamArray args As Object()) As String
            Return NameOf([GROUPBOX_TWO])
        End Function
        Public Shared Function [GeneralLogSource](ParamArray args As Object()) As String
            Return NameOf([GeneralLogSource])
        End Function
        Public Shared Function [GeneralMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([GeneralMappingsGroupName])
        End Function
        Public Shared Function [GeneralOperationError](ParamArray args As Object()) As String
            Return NameOf([GeneralOperationError])
        End Function
        Public Shared Function [GetErrorCaption](ParamArray args As Object()) As String
            Return NameOf([GetErrorCaption])
        End Function
        Public Shared Function [GetSourceTypeError](ParamArray args As Object()) As String
            Return NameOf([GetSourceTypeError])
        End Function
        Public Shared Function [GridClassNameText](ParamArray args As Object()) As String
            Return NameOf([GridClassNameText])
        End Function
        Public Shared Function [GridErrorCaption](ParamArray args As Object()) As String
            Return NameOf([GridErrorCaption])
        End Function
        Public Shared Function [GridEventsLogSource](ParamArray args As Object()) As String
            Return NameOf([GridEventsLogSource])
        End Function
        Public Shared Function [GridFontName](ParamArray args As Object()) As String
            Return NameOf([GridFontName])
        End Function
        Public Shared Function [GridLogSource](ParamArray args As Object()) As String
            Return NameOf([GridLogSource])
        End Function
        Public Shared Function [GridModuleName](ParamArray args As Object()) As String
            Return NameOf([GridModuleName])
        End Function
        Public Shared Function [GroupMemberName](ParamArray args As Object()) As String
            Return NameOf([GroupMemberName])
        End Function
        Public Shared Function [HoursText](ParamArray args As Object()) As String
            Return NameOf([HoursText])
        End Function
        Public Shared Function [HtmlBlankLine](ParamArray args As Object()) As String
            Return NameOf([HtmlBlankLine])
        End Function
        Public Shared Function [HtmlBodyEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlBodyEnd])
        End Function
        Public Shared Function [HtmlBodyStart](ParamArray args As Object()) As String
            Return NameOf([HtmlBodyStart])
        End Function
        Public Shared Function [HtmlContentForBodyEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForBodyEndTag])
        End Function
        Public Shared Function [HtmlContentForBodyStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForBodyStartTag])
        End Function
        Public Shared Function [HtmlContentForCloseDiv](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForCloseDiv])
        End Function
        Public Shared Function [HtmlContentForDestinationLibraryText](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForDestinationLibraryText])
        End Function
        Public Shared Function [HtmlContentForDivEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForDivEndTag])
        End Function
        Public Shared Function [HtmlContentForDivStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForDivStartTag])
        End Function
        Public Shared Function [HtmlContentForEntryEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForEntryEnd])
        End Function
        Public Shared Function [HtmlContentForEntryStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForEntryStart])
        End Function
        Public Shared Function [HtmlContentForFormEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForFormEndTag])
        End Function
        Public Shared Function [HtmlContentForFormStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForFormStartTag])
        End Function
        Public Shared Function [HtmlContentForGroupLinkEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForGroupLinkEnd])
        End Function
        Public Shared Function [HtmlContentForGroupLinkStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForGroupLinkStart])
        End Function
        Public Shared Function [HtmlContentForHeadTags](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForHeadTags])
        End Function
        Public Shared Function [HtmlContentForHeaderEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForHeaderEndTag])
        End Function
        Public Shared Function [HtmlContentForHeaderStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForHeaderStartTag])
        End Function
        Public Shared Function [HtmlContentForHrTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForHrTag])
        End Function
        Public Shared Function [HtmlContentForLinkEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForLinkEnd])
        End Function
        Public Shared Function [HtmlContentForLinkSectionEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForLinkSectionEnd])
        End Function
        Public Shared Function [HtmlContentForLinkSectionStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForLinkSectionStart])
        End Function
        Public Shared Function [HtmlContentForLinkStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForLinkStart])
        End Function
        Public Shared Function [HtmlContentForNote](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForNote])
        End Function
        Public Shared Function [HtmlContentForPendingStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForPendingStart])
        End Function
        Public Shared Function [HtmlContentForSectionEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForSectionEndTag])
        End Function
        Public Shared Function [HtmlContentForTBodyEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTBodyEndTag])
        End Function
        Public Shared Function [HtmlContentForTBodyStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTBodyStartTag])
        End Function
        Public Shared Function [HtmlContentForTHeadEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTHeadEndTag])
        End Function
        Public Shared Function [HtmlContentForTHeadStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTHeadStartTag])
        End Function
        Public Shared Function [HtmlContentForTableEndTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTableEndTag])
        End Function
        Public Shared Function [HtmlContentForTableStartTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTableStartTag])
        End Function
        Public Shared Function [HtmlContentForTaskSettingsEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTaskSettingsEnd])
        End Function
        Public Shared Function [HtmlContentForTaskSettingsStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTaskSettingsStart])
        End Function
        Public Shared Function [HtmlContentForTemplateLinkStart](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTemplateLinkStart])
        End Function
        Public Shared Function [HtmlContentForTemplateTag](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTemplateTag])
        End Function
        Public Shared Function [HtmlContentForTitle](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForTitle])
        End Function
        Public Shared Function [HtmlContentForWarning](ParamArray args As Object()) As String
            Return NameOf([HtmlContentForWarning])
        End Function
        Public Shared Function [HtmlDocumentEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlDocumentEnd])
        End Function
        Public Shared Function [HtmlDomainMappingHeader1](ParamArray args As Object()) As String
            Return NameOf([HtmlDomainMappingHeader1])
        End Function
        Public Shared Function [HtmlDomainMappingHeader2](ParamArray args As Object()) As String
            Return NameOf([HtmlDomainMappingHeader2])
        End Function
        Public Shared Function [HtmlEmptyLine](ParamArray args As Object()) As String
            Return NameOf([HtmlEmptyLine])
        End Function
        Public Shared Function [HtmlErrorPrefix](ParamArray args As Object()) As String
            Return NameOf([HtmlErrorPrefix])
        End Function
        Public Shared Function [HtmlErrorSuffix](ParamArray args As Object()) As String
            Return NameOf([HtmlErrorSuffix])
        End Function
        Public Shared Function [HtmlFilterHeader](ParamArray args As Object()) As String
            Return NameOf([HtmlFilterHeader])
        End Function
        Public Shared Function [HtmlHeader01](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader01])
        End Function
        Public Shared Function [HtmlHeader02](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader02])
        End Function
        Public Shared Function [HtmlHeader03](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader03])
        End Function
        Public Shared Function [HtmlHeader04](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader04])
        End Function
        Public Shared Function [HtmlHeader05](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader05])
        End Function
        Public Shared Function [HtmlHeader06](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader06])
        End Function
        Public Shared Function [HtmlHeader07](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader07])
        End Function
        Public Shared Function [HtmlHeader08](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader08])
        End Function
        Public Shared Function [HtmlHeader09](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader09])
        End Function
        Public Shared Function [HtmlHeader10](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader10])
        End Function
        Public Shared Function [HtmlHeader11](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader11])
        End Function
        Public Shared Function [HtmlHeader12](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader12])
        End Function
        Public Shared Function [HtmlHeader13](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader13])
        End Function
        Public Shared Function [HtmlHeader14](ParamArray args As Object()) As String
            Return NameOf([HtmlHeader14])
        End Function
        Public Shared Function [HtmlHorizontalLine](ParamArray args As Object()) As String
            Return NameOf([HtmlHorizontalLine])
        End Function
        Public Shared Function [HtmlLabelCellEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlLabelCellEnd])
        End Function
        Public Shared Function [HtmlLabelCellStart](ParamArray args As Object()) As String
            Return NameOf([HtmlLabelCellStart])
        End Function
        Public Shared Function [HtmlMappingHeader1](ParamArray args As Object()) As String
            Return NameOf([HtmlMappingHeader1])
        End Function
        Public Shared Function [HtmlMappingHeader2](ParamArray args As Object()) As String
            Return NameOf([HtmlMappingHeader2])
        End Function
        Public Shared Function [HtmlMappingHeader3](ParamArray args As Object()) As String
            Return NameOf([HtmlMappingHeader3])
        End Function
        Public Shared Function [HtmlMappingHeader4](ParamArray args As Object()) As String
            Return NameOf([HtmlMappingHeader4])
        End Function
        Public Shared Function [HtmlMetadataFileLabel](ParamArray args As Object()) As String
            Return NameOf([HtmlMetadataFileLabel])
        End Function
        Public Shared Function [HtmlMetadataFileNoneValueStart](ParamArray args As Object()) As String
            Return NameOf([HtmlMetadataFileNoneValueStart])
        End Function
        Public Shared Function [HtmlMetadataFileValueStart](ParamArray args As Object()) As String
            Return NameOf([HtmlMetadataFileValueStart])
        End Function
        Public Shared Function [HtmlNewBlankLine](ParamArray args As Object()) As String
            Return NameOf([HtmlNewBlankLine])
        End Function
        Public Shared Function [HtmlNotesHeader](ParamArray args As Object()) As String
            Return NameOf([HtmlNotesHeader])
        End Function
        Public Shared Function [HtmlPathValueEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlPathValueEnd])
        End Function
        Public Shared Function [HtmlPermissionMappingHeader1](ParamArray args As Object()) As String
            Return NameOf([HtmlPermissionMappingHeader1])
        End Function
        Public Shared Function [HtmlPermissionMappingHeader2](ParamArray args As Object()) As String
            Return NameOf([HtmlPermissionMappingHeader2])
        End Function
        Public Shared Function [HtmlRowEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlRowEnd])
        End Function
        Public Shared Function [HtmlRowStart](ParamArray args As Object()) As String
            Return NameOf([HtmlRowStart])
        End Function
        Public Shared Function [HtmlSectionHeadingEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlSectionHeadingEnd])
        End Function
        Public Shared Function [HtmlSectionHeadingStart](ParamArray args As Object()) As String
            Return NameOf([HtmlSectionHeadingStart])
        End Function
        Public Shared Function [HtmlSectionHeadingTextEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlSectionHeadingTextEnd])
        End Function
        Public Shared Function [HtmlSectionHeadingTextStart](ParamArray args As Object()) As String
            Return NameOf([HtmlSectionHeadingTextStart])
        End Function
        Public Shared Function [HtmlSourcePathLabel](ParamArray args As Object()) As String
            Return NameOf([HtmlSourcePathLabel])
        End Function
        Public Shared Function [HtmlSourcePathValueStart](ParamArray args As Object()) As String
            Return NameOf([HtmlSourcePathValueStart])
        End Function
        Public Shared Function [HtmlSpacerEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlSpacerEnd])
        End Function
        Public Shared Function [HtmlSpacerStart](ParamArray args As Object()) As String
            Return NameOf([HtmlSpacerStart])
        End Function
        Public Shared Function [HtmlUserMappingHeader1](ParamArray args As Object()) As String
            Return NameOf([HtmlUserMappingHeader1])
        End Function
        Public Shared Function [HtmlUserMappingHeader2](ParamArray args As Object()) As String
            Return NameOf([HtmlUserMappingHeader2])
        End Function
        Public Shared Function [HtmlValueCellEnd](ParamArray args As Object()) As String
            Return NameOf([HtmlValueCellEnd])
        End Function
        Public Shared Function [HtmlValueCellStart](ParamArray args As Object()) As String
            Return NameOf([HtmlValueCellStart])
        End Function
        Public Shared Function [IdentifierName_](ParamArray args As Object()) As String
            Return NameOf([IdentifierName_])
        End Function
        Public Shared Function [IdleDescription](ParamArray args As Object()) As String
            Return NameOf([IdleDescription])
        End Function
        Public Shared Function [IdleTaskName](ParamArray args As Object()) As String
            Return NameOf([IdleTaskName])
        End Function
        Public Shared Function [ImgButtonsImageStreamKey](ParamArray args As Object()) As String
            Return NameOf([ImgButtonsImageStreamKey])
        End Function
        Public Shared Function [ImgButtonsKey4](ParamArray args As Object()) As String
            Return NameOf([ImgButtonsKey4])
        End Function
        Public Shared Function [ImgButtonsKey5](ParamArray args As Object()) As String
            Return NameOf([ImgButtonsKey5])
        End Function
        Public Shared Function [ImgColumnDataPropertyName](ParamArray args As Object()) As String
            Return NameOf([ImgColumnDataPropertyName])
        End Function
        Public Shared Function [ImgColumnName](ParamArray args As Object()) As String
            Return NameOf([ImgColumnName])
        End Function
        Public Shared Function [ImgSourceImageStreamKey](ParamArray args As Object()) As String
            Return NameOf([ImgSourceImageStreamKey])
        End Function
        Public Shared Function [ImgSourceKey0](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey0])
        End Function
        Public Shared Function [ImgSourceKey1](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey1])
        End Function
        Public Shared Function [ImgSourceKey2](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey2])
        End Function
        Public Shared Function [ImgSourceKey3](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey3])
        End Function
        Public Shared Function [ImgSourceKey4](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey4])
        End Function
        Public Shared Function [ImgSourceKey5](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey5])
        End Function
        Public Shared Function [ImgSourceKey6](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey6])
        End Function
        Public Shared Function [ImgSourceKey7](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey7])
        End Function
        Public Shared Function [ImgSourceKey8](ParamArray args As Object()) As String
            Return NameOf([ImgSourceKey8])
        End Function
        Public Shared Function [ImportItemsProcessText](ParamArray args As Object()) As String
            Return NameOf([ImportItemsProcessText])
        End Function
        Public Shared Function [ImportMappedColumn](ParamArray args As Object()) As String
            Return NameOf([ImportMappedColumn])
        End Function
        Public Shared Function [ImportSourceCaption](ParamArray args As Object()) As String
            Return NameOf([ImportSourceCaption])
        End Function
        Public Shared Function [ImportSourceDescription](ParamArray args As Object()) As String
            Return NameOf([ImportSourceDescription])
        End Function
        Public Shared Function [ImportSourceStep](ParamArray args As Object()) As String
            Return NameOf([ImportSourceStep])
        End Function
        Public Shared Function [ImportSourceTitle](ParamArray args As Object()) As String
            Return NameOf([ImportSourceTitle])
        End Function
        Public Shared Function [ImportSourceViewName](ParamArray args As Object()) As String
            Return NameOf([ImportSourceViewName])
        End Function
        Public Shared Function [IndexColumn](ParamArray args As Object()) As String
            Return NameOf([IndexColumn])
        End Function
        Public Shared Function [IndexColumnName](ParamArray args As Object()) As String
            Return NameOf([IndexColumnName])
        End Function
        Public Shared Function [InvalidFileNameChars](ParamArray args As Object()) As String
            Return NameOf([InvalidFileNameChars])
        End Function
        Public Shared Function [InvalidFileNameCharsMessage](ParamArray args As Object()) As String
            Return NameOf([InvalidFileNameCharsMessage])
        End Function
        Public Shared Function [InvalidProfileWarning](ParamArray args As Object()) As String
            Return NameOf([InvalidProfileWarning])
        End Function
        Public Shared Function [InvalidTaskNameFormat](ParamArray args As Object()) As String
            Return NameOf([InvalidTaskNameFormat])
        End Function
        Public Shared Function [IsFixedDriveText](ParamArray args As Object()) As String
            Return NameOf([IsFixedDriveText])
        End Function
        Public Shared Function [IsOnlineCheckBoxName](ParamArray args As Object()) As String
            Return NameOf([IsOnlineCheckBoxName])
        End Function
        Public Shared Function [IsOnlineCheckBoxText](ParamArray args As Object()) As String
            Return NameOf([IsOnlineCheckBoxText])
        End Function
        Public Shared Function [ItemCheckedValue](ParamArray args As Object()) As String
            Return NameOf([ItemCheckedValue])
        End Function
        Public Shared Function [ItemCountSuffixText](ParamArray args As Object()) As String
            Return NameOf([ItemCountSuffixText])
        End Function
        Public Shared Function [ItemId](ParamArray args As Object()) As String
            Return NameOf([ItemId])
        End Function
        Public Shared Function [ItemIdHeader](ParamArray args As Object()) As String
            Return NameOf([ItemIdHeader])
        End Function
        Public Shared Function [ItemListGuid](ParamArray args As Object()) As String
            Return NameOf([ItemListGuid])
        End Function
        Public Shared Function [ItemListSiteUrl](ParamArray args As Object()) As String
            Return NameOf([ItemListSiteUrl])
        End Function
        Public Shared Function [ItemLogColumns](ParamArray args As Object()) As String
            Return NameOf([ItemLogColumns])
        End Function
        Public Shared Function [ItemName](ParamArray args As Object()) As String
            Return NameOf([ItemName])
        End Function
        Public Shared Function [ItemNotAdded](ParamArray args As Object()) As String
            Return NameOf([ItemNotAdded])
        End Function
        Public Shared Function [ItemNotAddedSource](ParamArray args As Object()) As String
            Return NameOf([ItemNotAddedSource])
        End Function
        Public Shared Function [ItemSiteUrl](ParamArray args As Object()) As String
            Return NameOf([ItemSiteUrl])
        End Function
        Public Shared Function [ItemSizeColumnText](ParamArray args As Object()) As String
            Return NameOf([ItemSizeColumnText])
        End Function
        Public Shared Function [ItemUncheckedValue](ParamArray args As Object()) As String
            Return NameOf([ItemUncheckedValue])
        End Function
        Public Shared Function [ItemsAddedForImportLabelName](ParamArray args As Object()) As String
            Return NameOf([ItemsAddedForImportLabelName])
        End Function
        Public Shared Function [ItemsAddedForImportLabelText](ParamArray args As Object()) As String
            Return NameOf([ItemsAddedForImportLabelText])
        End Function
        Public Shared Function [ItemsDataColumn](ParamArray args As Object()) As String
            Return NameOf([ItemsDataColumn])
        End Function
        Public Shared Function [ItemsGridDataErrorText](ParamArray args As Object()) As String
            Return NameOf([ItemsGridDataErrorText])
        End Function
        Public Shared Function [ItemsGridName](ParamArray args As Object()) As String
            Return NameOf([ItemsGridName])
        End Function
        Public Shared Function [ItemsLogSource](ParamArray args As Object()) As String
            Return NameOf([ItemsLogSource])
        End Function
        Public Shared Function [ItemsToImportGridName](ParamArray args As Object()) As String
            Return NameOf([ItemsToImportGridName])
        End Function
        Public Shared Function [KeyPressSourceProperty](ParamArray args As Object()) As String
            Return NameOf([KeyPressSourceProperty])
        End Function
        Public Shared Function [KeyPressSourceValueProperty](ParamArray args As Object()) As String
            Return NameOf([KeyPressSourceValueProperty])
        End Function
        Public Shared Function [KeyPressTargetProperty](ParamArray args As Object()) As String
            Return NameOf([KeyPressTargetProperty])
        End Function
        Public Shared Function [LBL_MOVE_AFTER](ParamArray args As Object()) As String
            Return NameOf([LBL_MOVE_AFTER])
        End Function
        Public Shared Function [LBL_MOVE_OPTION](ParamArray args As Object()) As String
            Return NameOf([LBL_MOVE_OPTION])
        End Function
        Public Shared Function [LBL_NO](ParamArray args As Object()) As String
            Return NameOf([LBL_NO])
        End Function
        Public Shared Function [LBL_TARGET](ParamArray args As Object()) As String
            Return NameOf([LBL_TARGET])
        End Function
        Public Shared Function [LBL_TEXT_MOVE](ParamArray args As Object()) As String
            Return NameOf([LBL_TEXT_MOVE])
        End Function
        Public Shared Function [LBL_YES](ParamArray args As Object()) As String
            Return NameOf([LBL_YES])
        End Function
        Public Shared Function [LCMS_LABEL](ParamArray args As Object()) As String
            Return NameOf([LCMS_LABEL])
        End Function
        Public Shared Function [LCMS_LABEL_TARGET](ParamArray args As Object()) As String
            Return NameOf([LCMS_LABEL_TARGET])
        End Function
        Public Shared Function [Label1Name](ParamArray args As Object()) As String
            Return NameOf([Label1Name])
        End Function
        Public Shared Function [Label1Text](ParamArray args As Object()) As String
            Return NameOf([Label1Text])
        End Function
        Public Shared Function [Label2Name](ParamArray args As Object()) As String
            Return NameOf([Label2Name])
        End Function
        Public Shared Function [Label2Text](ParamArray args As Object()) As String
            Return NameOf([Label2Text])
        End Function
        Public Shared Function [Label3Name](ParamArray args As Object()) As String
            Return NameOf([Label3Name])
        End Function
        Public Shared Function [Label3Text](ParamArray args As Object()) As String
            Return NameOf([Label3Text])
        End Function
        Public Shared Function [Label4Name](ParamArray args As Object()) As String
            Return NameOf([Label4Name])
        End Function
        Public Shared Function [Label4Text](ParamArray args As Object()) As String
            Return NameOf([Label4Text])
        End Function
        Public Shared Function [LabelAfterMigration](ParamArray args As Object()) As String
            Return NameOf([LabelAfterMigration])
        End Function
        Public Shared Function [LabelApplyToChildren](ParamArray args As Object()) As String
            Return NameOf([LabelApplyToChildren])
        End Function
        Public Shared Function [LabelAssignment](ParamArray args As Object()) As String
            Return NameOf([LabelAssignment])
        End Function
        Public Shared Function [LabelChangedFilesOnly](ParamArray args As Object()) As String
            Return NameOf([LabelChangedFilesOnly])
        End Function
        Public Shared Function [LabelChangedSince](ParamArray args As Object()) As String
            Return NameOf([LabelChangedSince])
        End Function
        Public Shared Function [LabelCheckInComment](ParamArray args As Object()) As String
            Return NameOf([LabelCheckInComment])
        End Function
        Public Shared Function [LabelCheckedOutFiles](ParamArray args As Object()) As String
            Return NameOf([LabelCheckedOutFiles])
        End Function
        Public Shared Function [LabelDocumentStatus](ParamArray args As Object()) As String
            Return NameOf([LabelDocumentStatus])
        End Function
        Public Shared Function [LabelDomainMappingFile](ParamArray args As Object()) As String
            Return NameOf([LabelDomainMappingFile])
        End Function
        Public Shared Function [LabelExistingFiles](ParamArray args As Object()) As String
            Return NameOf([LabelExistingFiles])
        End Function
        Public Shared Function [LabelExistingPermissions](ParamArray args As Object()) As String
            Return NameOf([LabelExistingPermissions])
        End Function
        Public Shared Function [LabelFileFilter](ParamArray args As Object()) As String
            Return NameOf([LabelFileFilter])
        End Function
        Public Shared Function [LabelFileFilterValue](ParamArray args As Object()) As String
            Return NameOf([LabelFileFilterValue])
        End Function
        Public Shared Function [LabelFileLimit](ParamArray args As Object()) As String
            Return NameOf([LabelFileLimit])
        End Function
        Public Shared Function [LabelFolderFilter](ParamArray args As Object()) As String
            Return NameOf([LabelFolderFilter])
        End Function
        Public Shared Function [LabelFolderFilterValue](ParamArray args As Object()) As String
            Return NameOf([LabelFolderFilterValue])
        End Function
        Public Shared Function [LabelFolderLimit](ParamArray args As Object()) As String
            Return NameOf([LabelFolderLimit])
        End Function
        Public Shared Function [LabelFolderStructure](ParamArray args As Object()) As String
            Return NameOf([LabelFolderStructure])
        End Function
        Public Shared Function [LabelGrantPermissions](ParamArray args As Object()) As String
            Return NameOf([LabelGrantPermissions])
        End Function
        Public Shared Function [LabelIncludeFolders](ParamArray args As Object()) As String
            Return NameOf([LabelIncludeFolders])
        End Function
        Public Shared Function [LabelIncludeSubfolders](ParamArray args As Object()) As String
            Return NameOf([LabelIncludeSubfolders])
        End Function
        Public Shared Function [LabelKeyColumn](ParamArray args As Object()) As String
            Return NameOf([LabelKeyColumn])
        End Function
        Public Shared Function [LabelMetadataUpdateTarget](ParamArray args As Object()) As String
            Return NameOf([LabelMetadataUpdateTarget])
        End Function
        Public Shared Function [LabelMoveDestination](ParamArray args As Object()) As String
            Return NameOf([LabelMoveDestination])
        End Function
        Public Shared Function [LabelMovePreservePermissions](ParamArray args As Object()) As String
            Return NameOf([LabelMovePreservePermissions])
        End Function
        Public Shared Function [LabelNotes](ParamArray args As Object()) As String
            Return NameOf([LabelNotes])
        End Function
        Public Shared Function [LabelNtfsPermissions](ParamArray args As Object()) As String
            Return NameOf([LabelNtfsPermissions])
        End Function
        Public Shared Function [LabelOption](ParamArray args As Object()) As String
            Return NameOf([LabelOption])
        End Function
        Public Shared Function [LabelOverwriteAtDestination](ParamArray args As Object()) As String
            Return NameOf([LabelOverwriteAtDestination])
        End Function
        Public Shared Function [LabelPathColumn](ParamArray args As Object()) As String
            Return NameOf([LabelPathColumn])
        End Function
        Public Shared Function [LabelPermissionMappingFile](ParamArray args As Object()) As String
            Return NameOf([LabelPermissionMappingFile])
        End Function
        Public Shared Function [LabelPreservePermissions](ParamArray args As Object()) As String
            Return NameOf([LabelPreservePermissions])
        End Function
        Public Shared Function [LabelPrimaryAccounts](ParamArray args As Object()) As String
            Return NameOf([LabelPrimaryAccounts])
        End Function
        Public Shared Function [LabelRunAs](ParamArray args As Object()) As String
            Return NameOf([LabelRunAs])
        End Function
        Public Shared Function [LabelSecondaryAccounts](ParamArray args As Object()) As String
            Return NameOf([LabelSecondaryAccounts])
        End Function
        Public Shared Function [LabelServerUrl](ParamArray args As Object()) As String
            Return NameOf([LabelServerUrl])
        End Function
        Public Shared Function [LabelSharePermissions](ParamArray args As Object()) As String
            Return NameOf([LabelSharePermissions])
        End Function
        Public Shared Function [LabelSheetName](ParamArray args As Object()) As String
            Return NameOf([LabelSheetName])
        End Function
        Public Shared Function [LabelSiteUrl](ParamArray args As Object()) As String
            Return NameOf([LabelSiteUrl])
        End Function
        Public Shared Function [LabelUserMappingFile](ParamArray args As Object()) As String
            Return NameOf([LabelUserMappingFile])
        End Function
        Public Shared Function [LibraryInstancesSubNodeKey](ParamArray args As Object()) As String
            Return NameOf([LibraryInstancesSubNodeKey])
        End Function
        Public Shared Function [ListInstanceSubNodeKey](ParamArray args As Object()) As String
            Return NameOf([ListInstanceSubNodeKey])
        End Function
        Public Shared Function [ListItem](ParamArray args As Object()) As String
            Return NameOf([ListItem])
        End Function
        Public Shared Function [ListItemAlias](ParamArray args As Object()) As String
            Return NameOf([ListItemAlias])
        End Function
        Public Shared Function [ListItemName](ParamArray args As Object()) As String
            Return NameOf([ListItemName])
        End Function
        Public Shared Function [ListItemRetrieved](ParamArray args As Object()) As String
            Return NameOf([ListItemRetrieved])
        End Function
        Public Shared Function [ListItemSiteUrl](ParamArray args As Object()) As String
            Return NameOf([ListItemSiteUrl])
        End Function
        Public Shared Function [ListItemsRetrieved](ParamArray args As Object()) As String
            Return NameOf([ListItemsRetrieved])
        End Function
        Public Shared Function [ListNamePrefix](ParamArray args As Object()) As String
            Return NameOf([ListNamePrefix])
        End Function
        Public Shared Function [ListNameSeparator](ParamArray args As Object()) As String
            Return NameOf([ListNameSeparator])
        End Function
        Public Shared Function [ListSeparator](ParamArray args As Object()) As String
            Return NameOf([ListSeparator])
        End Function
        Public Shared Function [Listname_](ParamArray args As Object()) As String
            Return NameOf([Listname_])
        End Function
        Public Shared Function [LoadAddFormsError](ParamArray args As Object()) As String
            Return NameOf([LoadAddFormsError])
        End Function
        Public Shared Function [LoadColumnMappingError](ParamArray args As Object()) As String
            Return NameOf([LoadColumnMappingError])
        End Function
        Public Shared Function [LoadColumnMappingRowsError](ParamArray args As Object()) As String
            Return NameOf([LoadColumnMappingRowsError])
        End Function
        Public Shared Function [LoadColumnsProcess](ParamArray args As Object()) As String
            Return NameOf([LoadColumnsProcess])
        End Function
        Public Shared Function [LoadControlPanelError](ParamArray args As Object()) As String
            Return NameOf([LoadControlPanelError])
        End Function
        Public Shared Function [LoadControlPanelRowError](ParamArray args As Object()) As String
            Return NameOf([LoadControlPanelRowError])
        End Function
        Public Shared Function [LoadFilesProcess](ParamArray args As Object()) As String
            Return NameOf([LoadFilesProcess])
        End Function
        Public Shared Function [LoadFunctionItemsError](ParamArray args As Object()) As String
            Return NameOf([LoadFunctionItemsError])
        End Function
        Public Shared Function [LoadListsErrorMessage](ParamArray args As Object()) As String
            Return NameOf([LoadListsErrorMessage])
        End Function
        Public Shared Function [LoadMetadataColumnError](ParamArray args As Object()) As String
            Return NameOf([LoadMetadataColumnError])
        End Function
        Public Shared Function [LoadNewTemplatesError](ParamArray args As Object()) As String
            Return NameOf([LoadNewTemplatesError])
        End Function
        Public Shared Function [LoadNodeProcess](ParamArray args As Object()) As String
            Return NameOf([LoadNodeProcess])
        End Function
        Public Shared Function [LoadProfilesErrorMessage](ParamArray args As Object()) As String
            Return NameOf([LoadProfilesErrorMessage])
        End Function
        Public Shared Function [LoadProfilesTask](ParamArray args As Object()) As String
            Return NameOf([LoadProfilesTask])
        End Function
        Public Shared Function [LoadSourceNodeText](ParamArray args As Object()) As String
            Return NameOf([LoadSourceNodeText])
        End Function
        Public Shared Function [LoadTemplateColumnError](ParamArray args As Object()) As String
            Return NameOf([LoadTemplateColumnError])
        End Function
        Public Shared Function [LoadTemplateError](ParamArray args As Object()) As String
            Return NameOf([LoadTemplateError])
        End Function
        Public Shared Function [LoadTemplatesError](ParamArray args As Object()) As String
            Return NameOf([LoadTemplatesError])
        End Function
        Public Shared Function [LoadTemplatesProcess](ParamArray args As Object()) As String
            Return NameOf([LoadTemplatesProcess])
        End Function
        Public Shared Function [LoadingColumnMappingStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingColumnMappingStatus])
        End Function
        Public Shared Function [LoadingColumnMappings](ParamArray args As Object()) As String
            Return NameOf([LoadingColumnMappings])
        End Function
        Public Shared Function [LoadingDomainInfoMsg](ParamArray args As Object()) As String
            Return NameOf([LoadingDomainInfoMsg])
        End Function
        Public Shared Function [LoadingItemsStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingItemsStatus])
        End Function
        Public Shared Function [LoadingListItems](ParamArray args As Object()) As String
            Return NameOf([LoadingListItems])
        End Function
        Public Shared Function [LoadingListsStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingListsStatus])
        End Function
        Public Shared Function [LoadingPeopleMappings](ParamArray args As Object()) As String
            Return NameOf([LoadingPeopleMappings])
        End Function
        Public Shared Function [LoadingPermissionMappings](ParamArray args As Object()) As String
            Return NameOf([LoadingPermissionMappings])
        End Function
        Public Shared Function [LoadingProfilesStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingProfilesStatus])
        End Function
        Public Shared Function [LoadingProgressStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingProgressStatus])
        End Function
        Public Shared Function [LoadingTemplates](ParamArray args As Object()) As String
            Return NameOf([LoadingTemplates])
        End Function
        Public Shared Function [LogAccessSection](ParamArray args As Object()) As String
            Return NameOf([LogAccessSection])
        End Function
        Public Shared Function [LogColumnMappingRow](ParamArray args As Object()) As String
            Return NameOf([LogColumnMappingRow])
        End Function
        Public Shared Function [LogDocumentStatusSection](ParamArray args As Object()) As String
            Return NameOf([LogDocumentStatusSection])
        End Function
        Public Shared Function [LogError](ParamArray args As Object()) As String
            Return NameOf([LogError])
        End Function
        Public Shared Function [LogFolderOptionsSection](ParamArray args As Object()) As String
            Return NameOf([LogFolderOptionsSection])
        End Function
        Public Shared Function [LogGetErrorMsg](ParamArray args As Object()) As String
            Return NameOf([LogGetErrorMsg])
        End Function
        Public Shared Function [LogInitialise](ParamArray args As Object()) As String
            Return NameOf([LogInitialise])
        End Function
        Public Shared Function [LogMappingFilesSection](ParamArray args As Object()) As String
            Return NameOf([LogMappingFilesSection])
        End Function
        Public Shared Function [LogMappingSection](ParamArray args As Object()) As String
            Return NameOf([LogMappingSection])
        End Function
        Public Shared Function [LogMetadataFileSection](ParamArray args As Object()) As String
            Return NameOf([LogMetadataFileSection])
        End Function
        Public Shared Function [LogModuleReportBuilder](ParamArray args As Object()) As String
            Return NameOf([LogModuleReportBuilder])
        End Function
        Public Shared Function [LogModuleReportSections](ParamArray args As Object()) As String
            Return NameOf([LogModuleReportSections])
        End Function
        Public Shared Function [LogPermissionSection](ParamArray args As Object()) As String
            Return NameOf([LogPermissionSection])
        End Function
        Public Shared Function [LogPostMigrationSection](ParamArray args As Object()) As String
            Return NameOf([LogPostMigrationSection])
        End Function
        Public Shared Function [LogReportSelectionSource](ParamArray args As Object()) As String
            Return NameOf([LogReportSelectionSource])
        End Function
        Public Shared Function [LogRetrieveReportHeading](ParamArray args As Object()) As String
            Return NameOf([LogRetrieveReportHeading])
        End Function
        Public Shared Function [LogSection](ParamArray args As Object()) As String
            Return NameOf([LogSection])
        End Function
        Public Shared Function [LogSharePointSourceSection](ParamArray args As Object()) As String
            Return NameOf([LogSharePointSourceSection])
        End Function
        Public Shared Function [LogSiteSection](ParamArray args As Object()) As String
            Return NameOf([LogSiteSection])
        End Function
        Public Shared Function [LogSource](ParamArray args As Object()) As String
            Return NameOf([LogSource])
        End Function
        Public Shared Function [LogSourceFolderSection](ParamArray args As Object()) As String
            Return NameOf([LogSourceFolderSection])
        End Function
        Public Shared Function [LogSummarySection](ParamArray args As Object()) As String
            Return NameOf([LogSummarySection])
        End Function
        Public Shared Function [LogTargetSharePointSection](ParamArray args As Object()) As String
            Return NameOf([LogTargetSharePointSection])
        End Function
        Public Shared Function [LogType](ParamArray args As Object()) As String
            Return NameOf([LogType])
        End Function
        Public Shared Function [LogWriteError](ParamArray args As Object()) As String
            Return NameOf([LogWriteError])
        End Function
        Public Shared Function [Log_](ParamArray args As Object()) As String
            Return NameOf([Log_])
        End Function
        Public Shared Function [LogonDescription](ParamArray args As Object()) As String
            Return NameOf([LogonDescription])
        End Function
        Public Shared Function [LogonTaskName](ParamArray args As Object()) As String
            Return NameOf([LogonTaskName])
        End Function
        Public Shared Function [MICROSOFT_SAN_SERIF](ParamArray args As Object()) As String
            Return NameOf([MICROSOFT_SAN_SERIF])
        End Function
        Public Shared Function [MOVE_LABEL](ParamArray args As Object()) As String
            Return NameOf([MOVE_LABEL])
        End Function
        Public Shared Function [MOVE_NO](ParamArray args As Object()) As String
            Return NameOf([MOVE_NO])
        End Function
        Public Shared Function [MOVE_OPTION](ParamArray args As Object()) As String
            Return NameOf([MOVE_OPTION])
        End Function
        Public Shared Function [MOVE_PANEL](ParamArray args As Object()) As String
            Return NameOf([MOVE_PANEL])
        End Function
        Public Shared Function [MOVE_YES](ParamArray args As Object()) As String
            Return NameOf([MOVE_YES])
        End Function
        Public Shared Function [MappedPropertyNameColumn](ParamArray args As Object()) As String
            Return NameOf([MappedPropertyNameColumn])
        End Function
        Public Shared Function [MappingAlreadyExistsMessage](ParamArray args As Object()) As String
            Return NameOf([MappingAlreadyExistsMessage])
        End Function
        Public Shared Function [MappingConversionFailed](ParamArray args As Object()) As String
            Return NameOf([MappingConversionFailed])
        End Function
        Public Shared Function [MappingFileExtension](ParamArray args As Object()) As String
            Return NameOf([MappingFileExtension])
        End Function
        Public Shared Function [MappingFormComponentName](ParamArray args As Object()) As String
            Return NameOf([MappingFormComponentName])
        End Function
        Public Shared Function [MappingListItems](ParamArray args As Object()) As String
            Return NameOf([MappingListItems])
        End Function
        Public Shared Function [MappingLogSource](ParamArray args As Object()) As String
            Return NameOf([MappingLogSource])
        End Function
        Public Shared Function [MappingNotFound](ParamArray args As Object()) As String
            Return NameOf([MappingNotFound])
        End Function
        Public Shared Function [MappingOption1](ParamArray args As Object()) As String
            Return NameOf([MappingOption1])
        End Function
        Public Shared Function [MappingOption2](ParamArray args As Object()) As String
            Return NameOf([MappingOption2])
        End Function
        Public Shared Function [MappingOption3](ParamArray args As Object()) As String
            Return NameOf([MappingOption3])
        End Function
        Public Shared Function [MappingOption4](ParamArray args As Object()) As String
            Return NameOf([MappingOption4])
        End Function
        Public Shared Function [MappingOption5](ParamArray args As Object()) As String
            Return NameOf([MappingOption5])
        End Function
        Public Shared Function [MappingSettingsFileName](ParamArray args As Object()) As String
            Return NameOf([MappingSettingsFileName])
        End Function
        Public Shared Function [MappingSettingsFilePath](ParamArray args As Object()) As String
            Return NameOf([MappingSettingsFilePath])
        End Function
        Public Shared Function [MappingTypeDefaultValue](ParamArray args As Object()) As String
            Return NameOf([MappingTypeDefaultValue])
        End Function
        Public Shared Function [MappingTypeFormula](ParamArray args As Object()) As String
            Return NameOf([MappingTypeFormula])
        End Function
        Public Shared Function [MappingTypeMetadataColumn](ParamArray args As Object()) As String
            Return NameOf([MappingTypeMetadataColumn])
        End Function
        Public Shared Function [MappingTypeProperty](ParamArray args As Object()) As String
            Return NameOf([MappingTypeProperty])
        End Function
        Public Shared Function [MappingTypeSource](ParamArray args As Object()) As String
            Return NameOf([MappingTypeSource])
        End Function
        Public Shared Function [MappingTypeSourceValue](ParamArray args As Object()) As String
            Return NameOf([MappingTypeSourceValue])
        End Function
        Public Shared Function [MappingTypeSourceWithoutExtension](ParamArray args As Object()) As String
            Return NameOf([MappingTypeSourceWithoutExtension])
        End Function
        Public Shared Function [MappingWizardStep](ParamArray args As Object()) As String
            Return NameOf([MappingWizardStep])
        End Function
        Public Shared Function [MappingWizardViewName](ParamArray args As Object()) As String
            Return NameOf([MappingWizardViewName])
        End Function
        Public Shared Function [MappingsFolderName](ParamArray args As Object()) As String
            Return NameOf([MappingsFolderName])
        End Function
        Public Shared Function [Message](ParamArray args As Object()) As String
            Return NameOf([Message])
        End Function
        Public Shared Function [MessageCaption](ParamArray args As Object()) As String
            Return NameOf([MessageCaption])
        End Function
        Public Shared Function [MetaGetFilePath](ParamArray args As Object()) As String
            Return NameOf([MetaGetFilePath])
        End Function
        Public Shared Function [MetadataFileGroup](ParamArray args As Object()) As String
            Return NameOf([MetadataFileGroup])
        End Function
        Public Shared Function [MetadataFileNameColumn](ParamArray args As Object()) As String
            Return NameOf([MetadataFileNameColumn])
        End Function
        Public Shared Function [MetadataFileStep](ParamArray args As Object()) As String
            Return NameOf([MetadataFileStep])
        End Function
        Public Shared Function [MetadataFileTemplateName](ParamArray args As Object()) As String
            Return NameOf([MetadataFileTemplateName])
        End Function
        Public Shared Function [MetadataFileViewName](ParamArray args As Object()) As String
            Return NameOf([MetadataFileViewName])
        End Function
        Public Shared Function [MigrateWithErrorsOrWaningsCheckboxName](ParamArray args As Object()) As String
            Return NameOf([MigrateWithErrorsOrWaningsCheckboxName])
        End Function
        Public Shared Function [MigrateWithErrorsOrWaningsCheckboxTextKey](ParamArray args As Object()) As String
            Return NameOf([MigrateWithErrorsOrWaningsCheckboxTextKey])
        End Function
        Public Shared Function [MinutesText](ParamArray args As Object()) As String
            Return NameOf([MinutesText])
        End Function
        Public Shared Function [MissingProfilePrefix](ParamArray args As Object()) As String
            Return NameOf([MissingProfilePrefix])
        End Function
        Public Shared Function [MissingProfileSuffix](ParamArray args As Object()) As String
            Return NameOf([MissingProfileSuffix])
        End Function
        Public Shared Function [MissingProfileTag](ParamArray args As Object()) As String
            Return NameOf([MissingProfileTag])
        End Function
        Public Shared Function [MissingProfileTitle](ParamArray args As Object()) As String
            Return NameOf([MissingProfileTitle])
        End Function
        Public Shared Function [ModifiedByError](ParamArray args As Object()) As String
            Return NameOf([ModifiedByError])
        End Function
        Public Shared Function [ModifiedByMappingError](ParamArray args As Object()) As String
            Return NameOf([ModifiedByMappingError])
        End Function
        Public Shared Function [ModifiedDateColumnText](ParamArray args As Object()) As String
            Return NameOf([ModifiedDateColumnText])
        End Function
        Public Shared Function [ModifiedDateError](ParamArray args As Object()) As String
            Return NameOf([ModifiedDateError])
        End Function
        Public Shared Function [ModifiedDateMappingError](ParamArray args As Object()) As String
            Return NameOf([ModifiedDateMappingError])
        End Function
        Public Shared Function [ModuleName](ParamArray args As Object()) As String
            Return NameOf([ModuleName])
        End Function
        Public Shared Function [Monday](ParamArray args As Object()) As String
            Return NameOf([Monday])
        End Function
        Public Shared Function [Monthly](ParamArray args As Object()) As String
            Return NameOf([Monthly])
        End Function
        Public Shared Function [MonthlyTaskName](ParamArray args As Object()) As String
            Return NameOf([MonthlyTaskName])
        End Function
        Public Shared Function [MouseMoveIgnored](ParamArray args As Object()) As String
            Return NameOf([MouseMoveIgnored])
        End Function
        Public Shared Function [MoveDownButtonName](ParamArray args As Object()) As String
            Return NameOf([MoveDownButtonName])
        End Function
        Public Shared Function [MoveItemDownSource](ParamArray args As Object()) As String
            Return NameOf([MoveItemDownSource])
        End Function
        Public Shared Function [MoveLastButtonName](ParamArray args As Object()) As String
            Return NameOf([MoveLastButtonName])
        End Function
        Public Shared Function [MoveOptionsDescription](ParamArray args As Object()) As String
            Return NameOf([MoveOptionsDescription])
        End Function
        Public Shared Function [MoveOptionsStep](ParamArray args As Object()) As String
            Return NameOf([MoveOptionsStep])
        End Function
        Public Shared Function [MoveOptionsTitle](ParamArray args As Object()) As String
            Return NameOf([MoveOptionsTitle])
        End Function
        Public Shared Function [MoveTopButtonName](ParamArray args As Object()) As String
            Return NameOf([MoveTopButtonName])
        End Function
        Public Shared Function [MoveUpButtonName](ParamArray args As Object()) As String
            Return NameOf([MoveUpButtonName])
        End Function
        Public Shared Function [MyComputerPath](ParamArray args As Object()) As String
            Return NameOf([MyComputerPath])
        End Function
        Public Shared Function [MyComputerText](ParamArray args As Object()) As String
            Return NameOf([MyComputerText])
        End Function
        Public Shared Function [MyDocumentsFolderNameText](ParamArray args As Object()) As String
            Return NameOf([MyDocumentsFolderNameText])
        End Function
        Public Shared Function [MyDocumentsFolderPathText](ParamArray args As Object()) As String
            Return NameOf([MyDocumentsFolderPathText])
        End Function
        Public Shared Function [MyDocumentsKey](ParamArray args As Object()) As String
            Return NameOf([MyDocumentsKey])
        End Function
        Public Shared Function [MyDocumentsPath](ParamArray args As Object()) As String
            Return NameOf([MyDocumentsPath])
        End Function
        Public Shared Function [MyDocumentsText](ParamArray args As Object()) As String
            Return NameOf([MyDocumentsText])
        End Function
        Public Shared Function [MyReports](ParamArray args As Object()) As String
            Return NameOf([MyReports])
        End Function
        Public Shared Function [NA_](ParamArray args As Object()) As String
            Return NameOf([NA_])
        End Function
        Public Shared Function [NameAttribute](ParamArray args As Object()) As String
            Return NameOf([NameAttribute])
        End Function
        Public Shared Function [NameColumnText](ParamArray args As Object()) As String
            Return NameOf([NameColumnText])
        End Function
        Public Shared Function [NetworkNeighbourhoodKey](ParamArray args As Object()) As String
            Return NameOf([NetworkNeighbourhoodKey])
        End Function
        Public Shared Function [NetworkPlacesPath](ParamArray args As Object()) As String
            Return NameOf([NetworkPlacesPath])
        End Function
        Public Shared Function [NewFunctionText](ParamArray args As Object()) As String
            Return NameOf([NewFunctionText])
        End Function
        Public Shared Function [NewLineText](ParamArray args As Object()) As String
            Return NameOf([NewLineText])
        End Function
        Public Shared Function [NewRowSign](ParamArray args As Object()) As String
            Return NameOf([NewRowSign])
        End Function
        Public Shared Function [NewTemplateName](ParamArray args As Object()) As String
            Return NameOf([NewTemplateName])
        End Function
        Public Shared Function [NoActivityFound_](ParamArray args As Object()) As String
            Return NameOf([NoActivityFound_])
        End Function
        Public Shared Function [NoColumns1](ParamArray args As Object()) As String
            Return NameOf([NoColumns1])
        End Function
        Public Shared Function [NoColumns2](ParamArray args As Object()) As String
            Return NameOf([NoColumns2])
        End Function
        Public Shared Function [NoDayOfWeekMessage](ParamArray args As Object()) As String
            Return NameOf([NoDayOfWeekMessage])
        End Function
        Public Shared Function [NoDeleteTemplate1](ParamArray args As Object()) As String
            Return NameOf([NoDeleteTemplate1])
        End Function
        Public Shared Function [NoDeleteTemplate2](ParamArray args As Object()) As String
            Return NameOf([NoDeleteTemplate2])
        End Function
        Public Shared Function [NoEndDateText](ParamArray args As Object()) As String
            Return NameOf([NoEndDateText])
        End Function
        Public Shared Function [NoItemsFound](ParamArray args As Object()) As String
            Return NameOf([NoItemsFound])
        End Function
        Public Shared Function [NoItemsMessage](ParamArray args As Object()) As String
            Return NameOf([NoItemsMessage])
        End Function
        Public Shared Function [NoItemsSelectedMessage](ParamArray args As Object()) As String
            Return NameOf([NoItemsSelectedMessage])
        End Function
        Public Shared Function [NoItemsToProcess](ParamArray args As Object()) As String
            Return NameOf([NoItemsToProcess])
        End Function
        Public Shared Function [NoItemsToReimportMessage](ParamArray args As Object()) As String
            Return NameOf([NoItemsToReimportMessage])
        End Function
        Public Shared Function [NoLabel](ParamArray args As Object()) As String
            Return NameOf([NoLabel])
        End Function
        Public Shared Function [NoPasswordMessage](ParamArray args As Object()) As String
            Return NameOf([NoPasswordMessage])
        End Function
        Public Shared Function [NoPermissionColumns1](ParamArray args As Object()) As String
            Return NameOf([NoPermissionColumns1])
        End Function
        Public Shared Function [NoProfileSelectedMessage](ParamArray args As Object()) As String
            Return NameOf([NoProfileSelectedMessage])
        End Function
        Public Shared Function [NoRunAsUserMessage](ParamArray args As Object()) As String
            Return NameOf([NoRunAsUserMessage])
        End Function
        Public Shared Function [NoScheduleTimeMessage](ParamArray args As Object()) As String
            Return NameOf([NoScheduleTimeMessage])
        End Function
        Public Shared Function [NoText](ParamArray args As Object()) As String
            Return NameOf([NoText])
        End Function
        Public Shared Function [NoUserColumns1](ParamArray args As Object()) As String
            Return NameOf([NoUserColumns1])
        End Function
        Public Shared Function [NoneGroup](ParamArray args As Object()) As String
            Return NameOf([NoneGroup])
        End Function
        Public Shared Function [NoneStatusName](ParamArray args As Object()) As String
            Return NameOf([NoneStatusName])
        End Function
        Public Shared Function [NoneText](ParamArray args As Object()) As String
            Return NameOf([NoneText])
        End Function
        Public Shared Function [NothingAvailable](ParamArray args As Object()) As String
            Return NameOf([NothingAvailable])
        End Function
        Public Shared Function [NumberFormat_](ParamArray args As Object()) As String
            Return NameOf([NumberFormat_])
        End Function
        Public Shared Function [NumericColumnTag](ParamArray args As Object()) As String
            Return NameOf([NumericColumnTag])
        End Function
        Public Shared Function [OKButtonName](ParamArray args As Object()) As String
            Return NameOf([OKButtonName])
        End Function
        Public Shared Function [OKButtonText](ParamArray args As Object()) As String
            Return NameOf([OKButtonText])
        End Function
        Public Shared Function [OfEveryText](ParamArray args As Object()) As String
            Return NameOf([OfEveryText])
        End Function
        Public Shared Function [OfMonthsText](ParamArray args As Object()) As String
            Return NameOf([OfMonthsText])
        End Function
        Public Shared Function [OnText](ParamArray args As Object()) As String
            Return NameOf([OnText])
        End Function
        Public Shared Function [Once](ParamArray args As Object()) As String
            Return NameOf([Once])
        End Function
        Public Shared Function [OnceTaskName](ParamArray args As Object()) As String
            Return NameOf([OnceTaskName])
        End Function
        Public Shared Function [OpenNewMappingProcess](ParamArray args As Object()) As String
            Return NameOf([OpenNewMappingProcess])
        End Function
        Public Shared Function [OpenSettingsDialogError](ParamArray args As Object()) As String
            Return NameOf([OpenSettingsDialogError])
        End Function
        Public Shared Function [OpeningBrace_](ParamArray args As Object()) As String
            Return NameOf([OpeningBrace_])
        End Function
        Public Shared Function [OpeningBrace_Total](ParamArray args As Object()) As String
            Return NameOf([OpeningBrace_Total])
        End Function
        Public Shared Function [OrdColumn](ParamArray args As Object()) As String
            Return NameOf([OrdColumn])
        End Function
        Public Shared Function [OrderingPanelName](ParamArray args As Object()) As String
            Return NameOf([OrderingPanelName])
        End Function
        Public Shared Function [OtherMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([OtherMappingsGroupName])
        End Function
        Public Shared Function [OverwriteColumnName](ParamArray args As Object()) As String
            Return NameOf([OverwriteColumnName])
        End Function
        Public Shared Function [OverwriteFileRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([OverwriteFileRadioButtonName])
        End Function
        Public Shared Function [OverwriteFileRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([OverwriteFileRadioButtonText])
        End Function
        Public Shared Function [PageDescription](ParamArray args As Object()) As String
            Return NameOf([PageDescription])
        End Function
        Public Shared Function [PageTitle](ParamArray args As Object()) As String
            Return NameOf([PageTitle])
        End Function
        Public Shared Function [Panel1Name](ParamArray args As Object()) As String
            Return NameOf([Panel1Name])
        End Function
        Public Shared Function [PanelgridName](ParamArray args As Object()) As String
            Return NameOf([PanelgridName])
        End Function
        Public Shared Function [PasswordLabelName](ParamArray args As Object()) As String
            Return NameOf([PasswordLabelName])
        End Function
        Public Shared Function [PasswordLabelText](ParamArray args As Object()) As String
            Return NameOf([PasswordLabelText])
        End Function
        Public Shared Function [PasswordPlaceholder](ParamArray args As Object()) As String
            Return NameOf([PasswordPlaceholder])
        End Function
        Public Shared Function [PasswordPlaceholderTag](ParamArray args As Object()) As String
            Return NameOf([PasswordPlaceholderTag])
        End Function
        Public Shared Function [PasswordTextBoxName](ParamArray args As Object()) As String
            Return NameOf([PasswordTextBoxName])
        End Function
        Public Shared Function [PathSeparator](ParamArray args As Object()) As String
            Return NameOf([PathSeparator])
        End Function
        Public Shared Function [PendingStatusText](ParamArray args As Object()) As String
            Return NameOf([PendingStatusText])
        End Function
        Public Shared Function [PeriodName0](ParamArray args As Object()) As String
            Return NameOf([PeriodName0])
        End Function
        Public Shared Function [PeriodName1](ParamArray args As Object()) As String
            Return NameOf([PeriodName1])
        End Function
        Public Shared Function [PeriodName2](ParamArray args As Object()) As String
            Return NameOf([PeriodName2])
        End Function
        Public Shared Function [PeriodName3](ParamArray args As Object()) As String
            Return NameOf([PeriodName3])
        End Function
        Public Shared Function [PeriodName4](ParamArray args As Object()) As String
            Return NameOf([PeriodName4])
        End Function
        Public Shared Function [PeriodName5](ParamArray args As Object()) As String
            Return NameOf([PeriodName5])
        End Function
        Public Shared Function [PeriodName6](ParamArray args As Object()) As String
            Return NameOf([PeriodName6])
        End Function
        Public Shared Function [PeriodName7](ParamArray args As Object()) As String
            Return NameOf([PeriodName7])
        End Function
        Public Shared Function [PermissionMap_TargetLoginProcess](ParamArray args As Object()) As String
            Return NameOf([PermissionMap_TargetLoginProcess])
        End Function
        Public Shared Function [PermissionMapping](ParamArray args As Object()) As String
            Return NameOf([PermissionMapping])
        End Function
        Public Shared Function [PermissionMappingConfigPath](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingConfigPath])
        End Function
        Public Shared Function [PermissionMappingsFolder](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingsFolder])
        End Function
        Public Shared Function [PermissionMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingsGroupName])
        End Function
        Public Shared Function [PermissionPeopleMappingConfigPath](ParamArray args As Object()) As String
            Return NameOf([PermissionPeopleMappingConfigPath])
        End Function
        Public Shared Function [PermissionSelector_AllDocuments](ParamArray args As Object()) As String
            Return NameOf([PermissionSelector_AllDocuments])
        End Function
        Public Shared Function [PermissionSelector_AllItems](ParamArray args As Object()) As String
            Return NameOf([PermissionSelector_AllItems])
        End Function
        Public Shared Function [PermissionSelector_AllLists](ParamArray args As Object()) As String
            Return NameOf([PermissionSelector_AllLists])
        End Function
        Public Shared Function [PermissionSelector_MultiUser](ParamArray args As Object()) As String
            Return NameOf([PermissionSelector_MultiUser])
        End Function
        Public Shared Function [PermissionSelector_MultiUserSeparator](ParamArray args As Object()) As String
            Return NameOf([PermissionSelector_MultiUserSeparator])
        End Function
        Public Shared Function [Permission_Already_Mapped](ParamArray args As Object()) As String
            Return NameOf([Permission_Already_Mapped])
        End Function
        Public Shared Function [Permission_Already_Mapped_Message_1](ParamArray args As Object()) As String
            Return NameOf([Permission_Already_Mapped_Message_1])
        End Function
        Public Shared Function [Permission_Already_Mapped_Message_2](ParamArray args As Object()) As String
            Return NameOf([Permission_Already_Mapped_Message_2])
        End Function
        Public Shared Function [Permission_Error_Destination_Domain_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Destination_Domain_Required])
        End Function
        Public Shared Function [Permission_Error_Destination_Permission_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Destination_Permission_Required])
        End Function
        Public Shared Function [Permission_Error_Destination_User_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Destination_User_Required])
        End Function
        Public Shared Function [Permission_Error_Domain_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Domain_Required])
        End Function
        Public Shared Function [Permission_Error_Required_Message](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Required_Message])
        End Function
        Public Shared Function [Permission_Error_Source_Permission_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Source_Permission_Required])
        End Function
        Public Shared Function [Permission_Error_Source_User_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_Error_Source_User_Required])
        End Function
        Public Shared Function [Permission_MappingControl_Source_Domain_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_MappingControl_Source_Domain_Required])
        End Function
        Public Shared Function [Permission_MappingControl_Source_User_Required](ParamArray args As Object()) As String
            Return NameOf([Permission_MappingControl_Source_User_Required])
        End Function
        Public Shared Function [Permission_Not_Mapped_Value](ParamArray args As Object()) As String
            Return NameOf([Permission_Not_Mapped_Value])
        End Function
        Public Shared Function [Permission_Unmapped_Value](ParamArray args As Object()) As String
            Return NameOf([Permission_Unmapped_Value])
        End Function
        Public Shared Function [Permission_Unmapped_Value_not_allowed](ParamArray args As Object()) As String
            Return NameOf([Permission_Unmapped_Value_not_allowed])
        End Function
        Public Shared Function [Permission_Will_Be_Mapped](ParamArray args As Object()) As String
            Return NameOf([Permission_Will_Be_Mapped])
        End Function
        Public Shared Function [PermissionsMapping](ParamArray args As Object()) As String
            Return NameOf([PermissionsMapping])
        End Function
        Public Shared Function [PersonalKey](ParamArray args As Object()) As String
            Return NameOf([PersonalKey])
        End Function
        Public Shared Function [PictureValueOption](ParamArray args As Object()) As String
            Return NameOf([PictureValueOption])
        End Function
        Public Shared Function [PicturesKey](ParamArray args As Object()) As String
            Return NameOf([PicturesKey])
        End Function
        Public Shared Function [PopulateDesktopRowSource](ParamArray args As Object()) As String
            Return NameOf([PopulateDesktopRowSource])
        End Function
        Public Shared Function [PopulateDesktopSource](ParamArray args As Object()) As String
            Return NameOf([PopulateDesktopSource])
        End Function
        Public Shared Function [PopulateFileFolderSource](ParamArray args As Object()) As String
            Return NameOf([PopulateFileFolderSource])
        End Function
        Public Shared Function [PopulateFileSource](ParamArray args As Object()) As String
            Return NameOf([PopulateFileSource])
        End Function
        Public Shared Function [PopulateFunctionSource](ParamArray args As Object()) As String
            Return NameOf([PopulateFunctionSource])
        End Function
        Public Shared Function [PopulateItemSource](ParamArray args As Object()) As String
            Return NameOf([PopulateItemSource])
        End Function
        Public Shared Function [PopulateTreeSource](ParamArray args As Object()) As String
            Return NameOf([PopulateTreeSource])
        End Function
        Public Shared Function [PositionDataColumn](ParamArray args As Object()) As String
            Return NameOf([PositionDataColumn])
        End Function
        Public Shared Function [PrepareGrid](ParamArray args As Object()) As String
            Return NameOf([PrepareGrid])
        End Function
        Public Shared Function [PrependPanelName](ParamArray args As Object()) As String
            Return NameOf([PrependPanelName])
        End Function
        Public Shared Function [PrependTextBoxName](ParamArray args As Object()) As String
            Return NameOf([PrependTextBoxName])
        End Function
        Public Shared Function [PrimaryLogBanner](ParamArray args As Object()) As String
            Return NameOf([PrimaryLogBanner])
        End Function
        Public Shared Function [PrimaryLogDescription](ParamArray args As Object()) As String
            Return NameOf([PrimaryLogDescription])
        End Function
        Public Shared Function [PrimaryLogViewName](ParamArray args As Object()) As String
            Return NameOf([PrimaryLogViewName])
        End Function
        Public Shared Function [PrinterKey](ParamArray args As Object()) As String
            Return NameOf([PrinterKey])
        End Function
        Public Shared Function [PrintersPath](ParamArray args As Object()) As String
            Return NameOf([PrintersPath])
        End Function
        Public Shared Function [ProcessCompleted](ParamArray args As Object()) As String
            Return NameOf([ProcessCompleted])
        End Function
        Public Shared Function [ProcessStartError](ParamArray args As Object()) As String
            Return NameOf([ProcessStartError])
        End Function
        Public Shared Function [ProcessStartLogMethod](ParamArray args As Object()) As String
            Return NameOf([ProcessStartLogMethod])
        End Function
        Public Shared Function [ProcessStartLogSource](ParamArray args As Object()) As String
            Return NameOf([ProcessStartLogSource])
        End Function
        Public Shared Function [ProductName](ParamArray args As Object()) As String
            Return NameOf([ProductName])
        End Function
        Public Shared Function [ProductStat_](ParamArray args As Object()) As String
            Return NameOf([ProductStat_])
        End Function
        Public Shared Function [ProductStatistics_](ParamArray args As Object()) As String
            Return NameOf([ProductStatistics_])
        End Function
        Public Shared Function [ProfileListName](ParamArray args As Object()) As String
            Return NameOf([ProfileListName])
        End Function
        Public Shared Function [ProfileManagerButtonName](ParamArray args As Object()) As String
            Return NameOf([ProfileManagerButtonName])
        End Function
        Public Shared Function [ProfileManagerButtonText](ParamArray args As Object()) As String
            Return NameOf([ProfileManagerButtonText])
        End Function
        Public Shared Function [ProfileRequiredMessage](ParamArray args As Object()) As String
            Return NameOf([ProfileRequiredMessage])
        End Function
        Public Shared Function [ProfileSaveFailedMessage](ParamArray args As Object()) As String
            Return NameOf([ProfileSaveFailedMessage])
        End Function
        Public Shared Function [ProfileWarningPrefix](ParamArray args As Object()) As String
            Return NameOf([ProfileWarningPrefix])
        End Function
        Public Shared Function [ProfileWarningSuffix](ParamArray args As Object()) As String
            Return NameOf([ProfileWarningSuffix])
        End Function
        Public Shared Function [ProfilesLogSource](ParamArray args As Object()) As String
            Return NameOf([ProfilesLogSource])
        End Function
        Public Shared Function [PropertyNameColumn](ParamArray args As Object()) As String
            Return NameOf([PropertyNameColumn])
        End Function
        Public Shared Function [PropertyValueColumn](ParamArray args As Object()) As String
            Return NameOf([PropertyValueColumn])
        End Function
        Public Shared Function [ProviderNone](ParamArray args As Object()) As String
            Return NameOf([ProviderNone])
        End Function
        Public Shared Function [ReadErrorCaption](ParamArray args As Object()) As String
            Return NameOf([ReadErrorCaption])
        End Function
        Public Shared Function [ReadItemsErrorMessage](ParamArray args As Object()) As String
            Return NameOf([ReadItemsErrorMessage])
        End Function
        Public Shared Function [ReadingFilesError](ParamArray args As Object()) As String
            Return NameOf([ReadingFilesError])
        End Function
        Public Shared Function [ReadingItemRow](ParamArray args As Object()) As String
            Return NameOf([ReadingItemRow])
        End Function
        Public Shared Function [ReadingItemsTable](ParamArray args As Object()) As String
            Return NameOf([ReadingItemsTable])
        End Function
        Public Shared Function [ReadingSelectedItemsInfo](ParamArray args As Object()) As String
            Return NameOf([ReadingSelectedItemsInfo])
        End Function
        Public Shared Function [ReadingSelectedItemsInfoError](ParamArray args As Object()) As String
            Return NameOf([ReadingSelectedItemsInfoError])
        End Function
        Public Shared Function [RecordAnnotations](ParamArray args As Object()) As String
            Return NameOf([RecordAnnotations])
        End Function
        Public Shared Function [RecordFiles_](ParamArray args As Object()) As String
            Return NameOf([RecordFiles_])
        End Function
        Public Shared Function [RecordFiles_Lib](ParamArray args As Object()) As String
            Return NameOf([RecordFiles_Lib])
        End Function
        Public Shared Function [RecycleBinPath](ParamArray args As Object()) As String
            Return NameOf([RecycleBinPath])
        End Function
        Public Shared Function [ReimportActivityFile](ParamArray args As Object()) As String
            Return NameOf([ReimportActivityFile])
        End Function
        Public Shared Function [ReimportCaption](ParamArray args As Object()) As String
            Return NameOf([ReimportCaption])
        End Function
        Public Shared Function [ReimportErrorActivityFile](ParamArray args As Object()) As String
            Return NameOf([ReimportErrorActivityFile])
        End Function
        Public Shared Function [ReimportFailedCaption](ParamArray args As Object()) As String
            Return NameOf([ReimportFailedCaption])
        End Function
        Public Shared Function [ReimportFailedMessage](ParamArray args As Object()) As String
            Return NameOf([ReimportFailedMessage])
        End Function
        Public Shared Function [ReimportFolderSuffix](ParamArray args As Object()) As String
            Return NameOf([ReimportFolderSuffix])
        End Function
        Public Shared Function [ReimportFormName](ParamArray args As Object()) As String
            Return NameOf([ReimportFormName])
        End Function
        Public Shared Function [ReimportFormTitle](ParamArray args As Object()) As String
            Return NameOf([ReimportFormTitle])
        End Function
        Public Shared Function [ReimportItemsFile](ParamArray args As Object()) As String
            Return NameOf([ReimportItemsFile])
        End Function
        Public Shared Function [ReloadMappingDataError](ParamArray args As Object()) As String
            Return NameOf([ReloadMappingDataError])
        End Function
        Public Shared Function [RemoteLocalizationTaskName](ParamArray args As Object()) As String
            Return NameOf([RemoteLocalizationTaskName])
        End Function
        Public Shared Function [RemoveAllButtonImageKey](ParamArray args As Object()) As String
            Return NameOf([RemoveAllButtonImageKey])
        End Function
        Public Shared Function [RemoveAllButtonName](ParamArray args As Object()) As String
            Return NameOf([RemoveAllButtonName])
        End Function
        Public Shared Function [RemoveAllButtonText](ParamArray args As Object()) As String
            Return NameOf([RemoveAllButtonText])
        End Function
        Public Shared Function [RemoveButtonImageKey](ParamArray args As Object()) As String
            Return NameOf([RemoveButtonImageKey])
        End Function
        Public Shared Function [RemoveButtonName](ParamArray args As Object()) As String
            Return NameOf([RemoveButtonName])
        End Function
        Public Shared Function [RemoveButtonText](ParamArray args As Object()) As String
            Return NameOf([RemoveButtonText])
        End Function
        Public Shared Function [RemoveFunctionItemError](ParamArray args As Object()) As String
            Return NameOf([RemoveFunctionItemError])
        End Function
        Public Shared Function [RemoveImageName](ParamArray args As Object()) As String
            Return NameOf([RemoveImageName])
        End Function
        Public Shared Function [RemoveProfilesCaption](ParamArray args As Object()) As String
            Return NameOf([RemoveProfilesCaption])
        End Function
        Public Shared Function [RemoveProfilesTask](ParamArray args As Object()) As String
            Return NameOf([RemoveProfilesTask])
        End Function
        Public Shared Function [RenameTaskType](ParamArray args As Object()) As String
            Return NameOf([RenameTaskType])
        End Function
        Public Shared Function [RenamingMapping](ParamArray args As Object()) As String
            Return NameOf([RenamingMapping])
        End Function
        Public Shared Function [RenamingMappingHeading](ParamArray args As Object()) As String
            Return NameOf([RenamingMappingHeading])
        End Function
        Public Shared Function [RenumberItemsSource](ParamArray args As Object()) As String
            Return NameOf([RenumberItemsSource])
        End Function
        Public Shared Function [RepeatEveryText](ParamArray args As Object()) As String
            Return NameOf([RepeatEveryText])
        End Function
        Public Shared Function [ReportDescription](ParamArray args As Object()) As String
            Return NameOf([ReportDescription])
        End Function
        Public Shared Function [ReportViewName](ParamArray args As Object()) As String
            Return NameOf([ReportViewName])
        End Function
        Public Shared Function [RequiredColumnsFormat](ParamArray args As Object()) As String
            Return NameOf([RequiredColumnsFormat])
        End Function
        Public Shared Function [RequiredColumnsMessage](ParamArray args As Object()) As String
            Return NameOf([RequiredColumnsMessage])
        End Function
        Public Shared Function [ReservedTaskNameMessage](ParamArray args As Object()) As String
            Return NameOf([ReservedTaskNameMessage])
        End Function
        Public Shared Function [RestoreMappingButtonName](ParamArray args As Object()) As String
            Return NameOf([RestoreMappingButtonName])
        End Function
        Public Shared Function [RestoreMappingButtonText](ParamArray args As Object()) As String
            Return NameOf([RestoreMappingButtonText])
        End Function
        Public Shared Function [RestoreMappingError](ParamArray args As Object()) As String
            Return NameOf([RestoreMappingError])
        End Function
        Public Shared Function [RestoreMappingImageKey](ParamArray args As Object()) As String
            Return NameOf([RestoreMappingImageKey])
        End Function
        Public Shared Function [RestoreMappingToolTip](ParamArray args As Object()) As String
            Return NameOf([RestoreMappingToolTip])
        End Function
        Public Shared Function [Result](ParamArray args As Object()) As String
            Return NameOf([Result])
        End Function
        Public Shared Function [RetrieveTemplate](ParamArray args As Object()) As String
            Return NameOf([RetrieveTemplate])
        End Function
        Public Shared Function [RetrieveTemplateFinished](ParamArray args As Object()) As String
            Return NameOf([RetrieveTemplateFinished])
        End Function
        Public Shared Function [RollbackMessageText](ParamArray args As Object()) As String
            Return NameOf([RollbackMessageText])
        End Function
        Public Shared Function [RollbackProcessText](ParamArray args As Object()) As String
            Return NameOf([RollbackProcessText])
        End Function
        Public Shared Function [RunAsChangedMessage](ParamArray args As Object()) As String
            Return NameOf([RunAsChangedMessage])
        End Function
        Public Shared Function [SEPARATOR](ParamArray args As Object()) As String
            Return NameOf([SEPARATOR])
        End Function
        Public Shared Function [SNoColumn](ParamArray args As Object()) As String
            Return NameOf([SNoColumn])
        End Function
        Public Shared Function [SNoHeader](ParamArray args As Object()) As String
            Return NameOf([SNoHeader])
        End Function
        Public Shared Function [SNoKey](ParamArray args As Object()) As String
            Return NameOf([SNoKey])
        End Function
        Public Shared Function [SOURCE_APPEND](ParamArray args As Object()) As String
            Return NameOf([SOURCE_APPEND])
        End Function
        Public Shared Function [SOURCE_LEAVE](ParamArray args As Object()) As String
            Return NameOf([SOURCE_LEAVE])
        End Function
        Public Shared Function [SOURCE_OVERWRITE](ParamArray args As Object()) As String
            Return NameOf([SOURCE_OVERWRITE])
        End Function
        Public Shared Function [SameTaskNameMessage](ParamArray args As Object()) As String
            Return NameOf([SameTaskNameMessage])
        End Function
        Public Shared Function [Saturday](ParamArray args As Object()) As String
            Return NameOf([Saturday])
        End Function
        Public Shared Function [SaveColumnMappingError](ParamArray args As Object()) As String
            Return NameOf([SaveColumnMappingError])
        End Function
        Public Shared Function [SaveColumnMappingSource](ParamArray args As Object()) As String
            Return NameOf([SaveColumnMappingSource])
        End Function
        Public Shared Function [SaveNewTemplateError](ParamArray args As Object()) As String
            Return NameOf([SaveNewTemplateError])
        End Function
        Public Shared Function [SavePanelName](ParamArray args As Object()) As String
            Return NameOf([SavePanelName])
        End Function
        Public Shared Function [SaveSettingsError](ParamArray args As Object()) As String
            Return NameOf([SaveSettingsError])
        End Function
        Public Shared Function [SaveTemplateButtonName](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateButtonName])
        End Function
        Public Shared Function [SaveTemplateButtonText](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateButtonText])
        End Function
        Public Shared Function [SaveTemplateError](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateError])
        End Function
        Public Shared Function [SaveTemplateRowError](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateRowError])
        End Function
        Public Shared Function [SaveTemplateSource](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateSource])
        End Function
        Public Shared Function [SaveTemplateToolTip](ParamArray args As Object()) As String
            Return NameOf([SaveTemplateToolTip])
        End Function
        Public Shared Function [SavedPasswordMarker](ParamArray args As Object()) As String
            Return NameOf([SavedPasswordMarker])
        End Function
        Public Shared Function [SavingItemsError](ParamArray args As Object()) As String
            Return NameOf([SavingItemsError])
        End Function
        Public Shared Function [SavingSelectedItems](ParamArray args As Object()) As String
            Return NameOf([SavingSelectedItems])
        End Function
        Public Shared Function [ScheduleStep](ParamArray args As Object()) As String
            Return NameOf([ScheduleStep])
        End Function
        Public Shared Function [ScheduleTaskPageSource](ParamArray args As Object()) As String
            Return NameOf([ScheduleTaskPageSource])
        End Function
        Public Shared Function [ScheduleTaskViewName](ParamArray args As Object()) As String
            Return NameOf([ScheduleTaskViewName])
        End Function
        Public Shared Function [SchemeNameOp](ParamArray args As Object()) As String
            Return NameOf([SchemeNameOp])
        End Function
        Public Shared Function [SearchFileProcessText](ParamArray args As Object()) As String
            Return NameOf([SearchFileProcessText])
        End Function
        Public Shared Function [SearchingFilesMessageText](ParamArray args As Object()) As String
            Return NameOf([SearchingFilesMessageText])
        End Function
        Public Shared Function [SearchingItemsMessageText](ParamArray args As Object()) As String
            Return NameOf([SearchingItemsMessageText])
        End Function
        Public Shared Function [SecondaryLogBanner](ParamArray args As Object()) As String
            Return NameOf([SecondaryLogBanner])
        End Function
        Public Shared Function [SecondaryLogDescription](ParamArray args As Object()) As String
            Return NameOf([SecondaryLogDescription])
        End Function
        Public Shared Function [SecondaryLogViewName](ParamArray args As Object()) As String
            Return NameOf([SecondaryLogViewName])
        End Function
        Public Shared Function [SectionAccessRestrictions](ParamArray args As Object()) As String
            Return NameOf([SectionAccessRestrictions])
        End Function
        Public Shared Function [SectionColumnMapping](ParamArray args As Object()) As String
            Return NameOf([SectionColumnMapping])
        End Function
        Public Shared Function [SectionDomainMappingPrefix](ParamArray args As Object()) As String
            Return NameOf([SectionDomainMappingPrefix])
        End Function
        Public Shared Function [SectionExistingFileOptions](ParamArray args As Object()) As String
            Return NameOf([SectionExistingFileOptions])
        End Function
        Public Shared Function [SectionFilters](ParamArray args As Object()) As String
            Return NameOf([SectionFilters])
        End Function
        Public Shared Function [SectionFolderOptions](ParamArray args As Object()) As String
            Return NameOf([SectionFolderOptions])
        End Function
        Public Shared Function [SectionMappingFiles](ParamArray args As Object()) As String
            Return NameOf([SectionMappingFiles])
        End Function
        Public Shared Function [SectionMappingSubheading](ParamArray args As Object()) As String
            Return NameOf([SectionMappingSubheading])
        End Function
        Public Shared Function [SectionMappingTemplatePrefix](ParamArray args As Object()) As String
            Return NameOf([SectionMappingTemplatePrefix])
        End Function
        Public Shared Function [SectionMetadataFile](ParamArray args As Object()) As String
            Return NameOf([SectionMetadataFile])
        End Function
        Public Shared Function [SectionMetadataUpdateOptions](ParamArray args As Object()) As String
            Return NameOf([SectionMetadataUpdateOptions])
        End Function
        Public Shared Function [SectionNotes](ParamArray args As Object()) As String
            Return NameOf([SectionNotes])
        End Function
        Public Shared Function [SectionPermissionMappingPrefix](ParamArray args As Object()) As String
            Return NameOf([SectionPermissionMappingPrefix])
        End Function
        Public Shared Function [SectionPermissionOptions](ParamArray args As Object()) As String
            Return NameOf([SectionPermissionOptions])
        End Function
        Public Shared Function [SectionPostMigration](ParamArray args As Object()) As String
            Return NameOf([SectionPostMigration])
        End Function
        Public Shared Function [SectionPrimaryAccess](ParamArray args As Object()) As String
            Return NameOf([SectionPrimaryAccess])
        End Function
        Public Shared Function [SectionSecondaryAccess](ParamArray args As Object()) As String
            Return NameOf([SectionSecondaryAccess])
        End Function
        Public Shared Function [SectionSharePointServerSource](ParamArray args As Object()) As String
            Return NameOf([SectionSharePointServerSource])
        End Function
        Public Shared Function [SectionSharePointSource](ParamArray args As Object()) As String
            Return NameOf([SectionSharePointSource])
        End Function
        Public Shared Function [SectionSourceAndTarget](ParamArray args As Object()) As String
            Return NameOf([SectionSourceAndTarget])
        End Function
        Public Shared Function [SectionSourceFilters](ParamArray args As Object()) As String
            Return NameOf([SectionSourceFilters])
        End Function
        Public Shared Function [SectionSourceFolder](ParamArray args As Object()) As String
            Return NameOf([SectionSourceFolder])
        End Function
        Public Shared Function [SectionSystemColumns](ParamArray args As Object()) As String
            Return NameOf([SectionSystemColumns])
        End Function
        Public Shared Function [SectionTargetSharePoint](ParamArray args As Object()) As String
            Return NameOf([SectionTargetSharePoint])
        End Function
        Public Shared Function [SectionUserMappingPrefix](ParamArray args As Object()) As String
            Return NameOf([SectionUserMappingPrefix])
        End Function
        Public Shared Function [SelectAllItemCountQuery](ParamArray args As Object()) As String
            Return NameOf([SelectAllItemCountQuery])
        End Function
        Public Shared Function [SelectAllItemLogQuery](ParamArray args As Object()) As String
            Return NameOf([SelectAllItemLogQuery])
        End Function
        Public Shared Function [SelectAllItemQuery](ParamArray args As Object()) As String
            Return NameOf([SelectAllItemQuery])
        End Function
        Public Shared Function [SelectAllName](ParamArray args As Object()) As String
            Return NameOf([SelectAllName])
        End Function
        Public Shared Function [SelectAtLeastOneItem](ParamArray args As Object()) As String
            Return NameOf([SelectAtLeastOneItem])
        End Function
        Public Shared Function [SelectColumnName](ParamArray args As Object()) As String
            Return NameOf([SelectColumnName])
        End Function
        Public Shared Function [SelectCountQuery](ParamArray args As Object()) As String
            Return NameOf([SelectCountQuery])
        End Function
        Public Shared Function [SelectDestinationContext](ParamArray args As Object()) As String
            Return NameOf([SelectDestinationContext])
        End Function
        Public Shared Function [SelectProfileToRemoveMessage](ParamArray args As Object()) As String
            Return NameOf([SelectProfileToRemoveMessage])
        End Function
        Public Shared Function [SelectedCountSuffixText](ParamArray args As Object()) As String
            Return NameOf([SelectedCountSuffixText])
        End Function
        Public Shared Function [SelectedMasterPageGalleryNameKey](ParamArray args As Object()) As String
            Return NameOf([SelectedMasterPageGalleryNameKey])
        End Function
        Public Shared Function [SelectionChangedError](ParamArray args As Object()) As String
            Return NameOf([SelectionChangedError])
        End Function
        Public Shared Function [SelectionCheckError](ParamArray args As Object()) As String
            Return NameOf([SelectionCheckError])
        End Function
        Public Shared Function [Seperator1Name](ParamArray args As Object()) As String
            Return NameOf([Seperator1Name])
        End Function
        Public Shared Function [SetComboBoxIndexLoadError](ParamArray args As Object()) As String
            Return NameOf([SetComboBoxIndexLoadError])
        End Function
        Public Shared Function [SettingsViewName](ParamArray args As Object()) As String
            Return NameOf([SettingsViewName])
        End Function
        Public Shared Function [SharePointColumn1](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn1])
        End Function
        Public Shared Function [SharePointColumn2](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn2])
        End Function
        Public Shared Function [SharePointColumn3](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn3])
        End Function
        Public Shared Function [SharePointColumn4](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn4])
        End Function
        Public Shared Function [SharePointColumn5](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn5])
        End Function
        Public Shared Function [SharePointColumn6](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn6])
        End Function
        Public Shared Function [SharePointColumn7](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn7])
        End Function
        Public Shared Function [SharePointColumn8](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn8])
        End Function
        Public Shared Function [SharePointColumn9](ParamArray args As Object()) As String
            Return NameOf([SharePointColumn9])
        End Function
        Public Shared Function [SharePointTab](ParamArray args As Object()) As String
            Return NameOf([SharePointTab])
        End Function
        Public Shared Function [SharePointValueOption](ParamArray args As Object()) As String
            Return NameOf([SharePointValueOption])
        End Function
        Public Shared Function [SharedString](ParamArray args As Object()) As String
            Return NameOf([SharedString])
        End Function
        Public Shared Function [ShellClsid](ParamArray args As Object()) As String
            Return NameOf([ShellClsid])
        End Function
        Public Shared Function [ShortPath1Text](ParamArray args As Object()) As String
            Return NameOf([ShortPath1Text])
        End Function
        Public Shared Function [ShortPathText](ParamArray args As Object()) As String
            Return NameOf([ShortPathText])
        End Function
        Public Shared Function [SingleDayText](ParamArray args As Object()) As String
            Return NameOf([SingleDayText])
        End Function
        Public Shared Function [SingleWeekText](ParamArray args As Object()) As String
            Return NameOf([SingleWeekText])
        End Function
        Public Shared Function [SizeColumnText](ParamArray args As Object()) As String
            Return NameOf([SizeColumnText])
        End Function
        Public Shared Function [SmallImageColumnName](ParamArray args As Object()) As String
            Return NameOf([SmallImageColumnName])
        End Function
        Public Shared Function [SmallTickMark](ParamArray args As Object()) As String
            Return NameOf([SmallTickMark])
        End Function
        Public Shared Function [SourceCharacterColumn](ParamArray args As Object()) As String
            Return NameOf([SourceCharacterColumn])
        End Function
        Public Shared Function [SourceColumn](ParamArray args As Object()) As String
            Return NameOf([SourceColumn])
        End Function
        Public Shared Function [SourceColumnName](ParamArray args As Object()) As String
            Return NameOf([SourceColumnName])
        End Function
        Public Shared Function [SourceConnectionLabelName](ParamArray args As Object()) As String
            Return NameOf([SourceConnectionLabelName])
        End Function
        Public Shared Function [SourceConnectionLabelText](ParamArray args As Object()) As String
            Return NameOf([SourceConnectionLabelText])
        End Function
        Public Shared Function [SourceDataColumn](ParamArray args As Object()) As String
            Return NameOf([SourceDataColumn])
        End Function
        Public Shared Function [SourceDataGridViewColumnName](ParamArray args As Object()) As String
            Return NameOf([SourceDataGridViewColumnName])
        End Function
        Public Shared Function [SourceDataPropertyName](ParamArray args As Object()) As String
            Return NameOf([SourceDataPropertyName])
        End Function
        Public Shared Function [SourceDestinationSplitterName](ParamArray args As Object()) As String
            Return NameOf([SourceDestinationSplitterName])
        End Function
        Public Shared Function [SourceField](ParamArray args As Object()) As String
            Return NameOf([SourceField])
        End Function
        Public Shared Function [SourceFilePathField](ParamArray args As Object()) As String
            Return NameOf([SourceFilePathField])
        End Function
        Public Shared Function [SourceHeader](ParamArray args As Object()) As String
            Return NameOf([SourceHeader])
        End Function
        Public Shared Function [SourceHeaderText](ParamArray args As Object()) As String
            Return NameOf([SourceHeaderText])
        End Function
        Public Shared Function [SourceKey](ParamArray args As Object()) As String
            Return NameOf([SourceKey])
        End Function
        Public Shared Function [SourceListItemCountLabelName](ParamArray args As Object()) As String
            Return NameOf([SourceListItemCountLabelName])
        End Function
        Public Shared Function [SourceListViewName](ParamArray args As Object()) As String
            Return NameOf([SourceListViewName])
        End Function
        Public Shared Function [SourceNameColumnText](ParamArray args As Object()) As String
            Return NameOf([SourceNameColumnText])
        End Function
        Public Shared Function [SourcePageLogSource](ParamArray args As Object()) As String
            Return NameOf([SourcePageLogSource])
        End Function
        Public Shared Function [SourcePanelName](ParamArray args As Object()) As String
            Return NameOf([SourcePanelName])
        End Function
        Public Shared Function [SourcePathTextBoxName](ParamArray args As Object()) As String
            Return NameOf([SourcePathTextBoxName])
        End Function
        Public Shared Function [SourceRequiredMessage](ParamArray args As Object()) As String
            Return NameOf([SourceRequiredMessage])
        End Function
        Public Shared Function [SourceRootPathText](ParamArray args As Object()) As String
            Return NameOf([SourceRootPathText])
        End Function
        Public Shared Function [SourceSelectionStep](ParamArray args As Object()) As String
            Return NameOf([SourceSelectionStep])
        End Function
        Public Shared Function [SourceSplitterName](ParamArray args As Object()) As String
            Return NameOf([SourceSplitterName])
        End Function
        Public Shared Function [SourceTextChangedError](ParamArray args As Object()) As String
            Return NameOf([SourceTextChangedError])
        End Function
        Public Shared Function [SourceTitleLabelName](ParamArray args As Object()) As String
            Return NameOf([SourceTitleLabelName])
        End Function
        Public Shared Function [SourceTitleLabelText](ParamArray args As Object()) As String
            Return NameOf([SourceTitleLabelText])
        End Function
        Public Shared Function [SourceTitlePanelName](ParamArray args As Object()) As String
            Return NameOf([SourceTitlePanelName])
        End Function
        Public Shared Function [SourceTreeViewName](ParamArray args As Object()) As String
            Return NameOf([SourceTreeViewName])
        End Function
        Public Shared Function [SourceTypeColumnText](ParamArray args As Object()) As String
            Return NameOf([SourceTypeColumnText])
        End Function
        Public Shared Function [SourceTypeKey](ParamArray args As Object()) As String
            Return NameOf([SourceTypeKey])
        End Function
        Public Shared Function [SourceUserMappingsFolder](ParamArray args As Object()) As String
            Return NameOf([SourceUserMappingsFolder])
        End Function
        Public Shared Function [Space_](ParamArray args As Object()) As String
            Return NameOf([Space_])
        End Function
        Public Shared Function [SpecifiedCredentialRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([SpecifiedCredentialRadioButtonName])
        End Function
        Public Shared Function [SpecifiedCredentialRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([SpecifiedCredentialRadioButtonText])
        End Function
        Public Shared Function [SpreadsheetExtension](ParamArray args As Object()) As String
            Return NameOf([SpreadsheetExtension])
        End Function
        Public Shared Function [SpreadsheetXmlExtension](ParamArray args As Object()) As String
            Return NameOf([SpreadsheetXmlExtension])
        End Function
        Public Shared Function [StartImportProcessText](ParamArray args As Object()) As String
            Return NameOf([StartImportProcessText])
        End Function
        Public Shared Function [StartProcessText](ParamArray args As Object()) As String
            Return NameOf([StartProcessText])
        End Function
        Public Shared Function [StartStatusProcessError](ParamArray args As Object()) As String
            Return NameOf([StartStatusProcessError])
        End Function
        Public Shared Function [StartingText](ParamArray args As Object()) As String
            Return NameOf([StartingText])
        End Function
        Public Shared Function [StartupDescription](ParamArray args As Object()) As String
            Return NameOf([StartupDescription])
        End Function
        Public Shared Function [StartupTaskName](ParamArray args As Object()) As String
            Return NameOf([StartupTaskName])
        End Function
        Public Shared Function [StatusColumnName](ParamArray args As Object()) As String
            Return NameOf([StatusColumnName])
        End Function
        Public Shared Function [StatusNFields](ParamArray args As Object()) As String
            Return NameOf([StatusNFields])
        End Function
        Public Shared Function [StoredPasswordMask](ParamArray args As Object()) As String
            Return NameOf([StoredPasswordMask])
        End Function
        Public Shared Function [StoredPasswordTag](ParamArray args As Object()) As String
            Return NameOf([StoredPasswordTag])
        End Function
        Public Shared Function [SummaryBanner](ParamArray args As Object()) As String
            Return NameOf([SummaryBanner])
        End Function
        Public Shared Function [SummaryDescription](ParamArray args As Object()) As String
            Return NameOf([SummaryDescription])
        End Function
        Public Shared Function [SummaryViewName](ParamArray args As Object()) As String
            Return NameOf([SummaryViewName])
        End Function
        Public Shared Function [Sunday](ParamArray args As Object()) As String
            Return NameOf([Sunday])
        End Function
        Public Shared Function [SupressVersionCheckboxName](ParamArray args As Object()) As String
            Return NameOf([SupressVersionCheckboxName])
        End Function
        Public Shared Function [SupressVersionCheckboxText](ParamArray args As Object()) As String
            Return NameOf([SupressVersionCheckboxText])
        End Function
        Public Shared Function [TARGET_LOCATION](ParamArray args As Object()) As String
            Return NameOf([TARGET_LOCATION])
        End Function
        Public Shared Function [TaskConfigFolderName](ParamArray args As Object()) As String
            Return NameOf([TaskConfigFolderName])
        End Function
        Public Shared Function [TaskConversionFailed](ParamArray args As Object()) As String
            Return NameOf([TaskConversionFailed])
        End Function
        Public Shared Function [TaskDetails](ParamArray args As Object()) As String
            Return NameOf([TaskDetails])
        End Function
        Public Shared Function [TaskExistsPrefix](ParamArray args As Object()) As String
            Return NameOf([TaskExistsPrefix])
        End Function
        Public Shared Function [TaskExistsSuffix](ParamArray args As Object()) As String
            Return NameOf([TaskExistsSuffix])
        End Function
        Public Shared Function [TaskHistoryTitlePanelName](ParamArray args As Object()) As String
            Return NameOf([TaskHistoryTitlePanelName])
        End Function
        Public Shared Function [TaskKeyword](ParamArray args As Object()) As String
            Return NameOf([TaskKeyword])
        End Function
        Public Shared Function [TaskName](ParamArray args As Object()) As String
            Return NameOf([TaskName])
        End Function
        Public Shared Function [TaskNameContainsDefaultMessage](ParamArray args As Object()) As String
            Return NameOf([TaskNameContainsDefaultMessage])
        End Function
        Public Shared Function [TaskNameStartsWithDefaultMessage](ParamArray args As Object()) As String
            Return NameOf([TaskNameStartsWithDefaultMessage])
        End Function
        Public Shared Function [TaskNameTitle](ParamArray args As Object()) As String
            Return NameOf([TaskNameTitle])
        End Function
        Public Shared Function [TaskNameTooLongMessage](ParamArray args As Object()) As String
            Return NameOf([TaskNameTooLongMessage])
        End Function
        Public Shared Function [TaskRunnerFileName](ParamArray args As Object()) As String
            Return NameOf([TaskRunnerFileName])
        End Function
        Public Shared Function [TaskScheduledPrefix](ParamArray args As Object()) As String
            Return NameOf([TaskScheduledPrefix])
        End Function
        Public Shared Function [TaskScheduledReadOnlySuffix](ParamArray args As Object()) As String
            Return NameOf([TaskScheduledReadOnlySuffix])
        End Function
        Public Shared Function [TaskScheduledSuffix](ParamArray args As Object()) As String
            Return NameOf([TaskScheduledSuffix])
        End Function
        Public Shared Function [TaskSettingsFileSuffix](ParamArray args As Object()) As String
            Return NameOf([TaskSettingsFileSuffix])
        End Function
        Public Shared Function [TaskSettingsHtmlError](ParamArray args As Object()) As String
            Return NameOf([TaskSettingsHtmlError])
        End Function
        Public Shared Function [TaskSettingsXmlFileName](ParamArray args As Object()) As String
            Return NameOf([TaskSettingsXmlFileName])
        End Function
        Public Shared Function [TaskTypeFileShareImport](ParamArray args As Object()) As String
            Return NameOf([TaskTypeFileShareImport])
        End Function
        Public Shared Function [TaskTypeFileShareMetadataImport](ParamArray args As Object()) As String
            Return NameOf([TaskTypeFileShareMetadataImport])
        End Function
        Public Shared Function [TaskTypeMetadataExport](ParamArray args As Object()) As String
            Return NameOf([TaskTypeMetadataExport])
        End Function
        Public Shared Function [TaskTypeMetadataUpdate](ParamArray args As Object()) As String
            Return NameOf([TaskTypeMetadataUpdate])
        End Function
        Public Shared Function [TaskTypeSharePointCopy](ParamArray args As Object()) As String
            Return NameOf([TaskTypeSharePointCopy])
        End Function
        Public Shared Function [TaskTypeSharePointPrefix](ParamArray args As Object()) As String
            Return NameOf([TaskTypeSharePointPrefix])
        End Function
        Public Shared Function [TaskTypeSharePointServerCopy](ParamArray args As Object()) As String
            Return NameOf([TaskTypeSharePointServerCopy])
        End Function
        Public Shared Function [TasksNotFound](ParamArray args As Object()) As String
            Return NameOf([TasksNotFound])
        End Function
        Public Shared Function [TemplateLabelText](ParamArray args As Object()) As String
            Return NameOf([TemplateLabelText])
        End Function
        Public Shared Function [TemplateSavedMessage](ParamArray args As Object()) As String
            Return NameOf([TemplateSavedMessage])
        End Function
        Public Shared Function [TemplateSavedMessageEnd](ParamArray args As Object()) As String
            Return NameOf([TemplateSavedMessageEnd])
        End Function
        Public Shared Function [TemplateSelectionError](ParamArray args As Object()) As String
            Return NameOf([TemplateSelectionError])
        End Function
        Public Shared Function [TextAnd](ParamArray args As Object()) As String
            Return NameOf([TextAnd])
        End Function
        Public Shared Function [TextApplyToChildrenNo](ParamArray args As Object()) As String
            Return NameOf([TextApplyToChildrenNo])
        End Function
        Public Shared Function [TextApplyToChildrenYes](ParamArray args As Object()) As String
            Return NameOf([TextApplyToChildrenYes])
        End Function
        Public Shared Function [TextApprovalStatusValue](ParamArray args As Object()) As String
            Return NameOf([TextApprovalStatusValue])
        End Function
        Public Shared Function [TextAssignmentAutomatic](ParamArray args As Object()) As String
            Return NameOf([TextAssignmentAutomatic])
        End Function
        Public Shared Function [TextAssignmentManual](ParamArray args As Object()) As String
            Return NameOf([TextAssignmentManual])
        End Function
        Public Shared Function [TextBoxColumn1Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn1Name])
        End Function
        Public Shared Function [TextBoxColumn2Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn2Name])
        End Function
        Public Shared Function [TextBoxColumn3Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn3Name])
        End Function
        Public Shared Function [TextBoxColumn4Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn4Name])
        End Function
        Public Shared Function [TextBoxColumn5Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn5Name])
        End Function
        Public Shared Function [TextBoxColumn6Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn6Name])
        End Function
        Public Shared Function [TextBoxColumn7Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn7Name])
        End Function
        Public Shared Function [TextBoxColumn8Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn8Name])
        End Function
        Public Shared Function [TextBoxColumn9Name](ParamArray args As Object()) As String
            Return NameOf([TextBoxColumn9Name])
        End Function
        Public Shared Function [TextCheckedOutCheckIn](ParamArray args As Object()) As String
            Return NameOf([TextCheckedOutCheckIn])
        End Function
        Public Shared Function [TextCheckedOutDiscard](ParamArray args As Object()) As String
            Return NameOf([TextCheckedOutDiscard])
        End Function
        Public Shared Function [TextCheckedOutSkip](ParamArray args As Object()) As String
            Return NameOf([TextCheckedOutSkip])
        End Function
        Public Shared Function [TextColumnTag](ParamArray args As Object()) As String
            Return NameOf([TextColumnTag])
        End Function
        Public Shared Function [TextCreateFoldersOnly](ParamArray args As Object()) As String
            Return NameOf([TextCreateFoldersOnly])
        End Function
        Public Shared Function [TextCustomPrefix](ParamArray args As Object()) As String
            Return NameOf([TextCustomPrefix])
        End Function
        Public Shared Function [TextCustomSuffix](ParamArray args As Object()) As String
            Return NameOf([TextCustomSuffix])
        End Function
        Public Shared Function [TextDefaultFolderOption](ParamArray args As Object()) As String
            Return NameOf([TextDefaultFolderOption])
        End Function
        Public Shared Function [TextDefaultTemplate](ParamArray args As Object()) As String
            Return NameOf([TextDefaultTemplate])
        End Function
        Public Shared Function [TextDeleteSourceFiles](ParamArray args As Object()) As String
            Return NameOf([TextDeleteSourceFiles])
        End Function
        Public Shared Function [TextDisabled](ParamArray args As Object()) As String
            Return NameOf([TextDisabled])
        End Function
        Public Shared Function [TextDraft](ParamArray args As Object()) As String
            Return NameOf([TextDraft])
        End Function
        Public Shared Function [TextEnabled](ParamArray args As Object()) As String
            Return NameOf([TextEnabled])
        End Function
        Public Shared Function [TextExistingFileOther](ParamArray args As Object()) As String
            Return NameOf([TextExistingFileOther])
        End Function
        Public Shared Function [TextExistingFileOverwrite](ParamArray args As Object()) As String
            Return NameOf([TextExistingFileOverwrite])
        End Function
        Public Shared Function [TextExistingFileRename](ParamArray args As Object()) As String
            Return NameOf([TextExistingFileRename])
        End Function
        Public Shared Function [TextExistingFileSkip](ParamArray args As Object()) As String
            Return NameOf([TextExistingFileSkip])
        End Function
        Public Shared Function [TextExistingPermissionsMerge](ParamArray args As Object()) As String
            Return NameOf([TextExistingPermissionsMerge])
        End Function
        Public Shared Function [TextExistingPermissionsOther](ParamArray args As Object()) As String
            Return NameOf([TextExistingPermissionsOther])
        End Function
        Public Shared Function [TextExistingPermissionsReplace](ParamArray args As Object()) As String
            Return NameOf([TextExistingPermissionsReplace])
        End Function
        Public Shared Function [TextFlattenFolders](ParamArray args As Object()) As String
            Return NameOf([TextFlattenFolders])
        End Function
        Public Shared Function [TextIncludeFoldersNo](ParamArray args As Object()) As String
            Return NameOf([TextIncludeFoldersNo])
        End Function
        Public Shared Function [TextIncludeFoldersYes](ParamArray args As Object()) As String
            Return NameOf([TextIncludeFoldersYes])
        End Function
        Public Shared Function [TextIncludeSubsitesNo](ParamArray args As Object()) As String
            Return NameOf([TextIncludeSubsitesNo])
        End Function
        Public Shared Function [TextIncludeSubsitesYes](ParamArray args As Object()) As String
            Return NameOf([TextIncludeSubsitesYes])
        End Function
        Public Shared Function [TextLimitSuffix](ParamArray args As Object()) As String
            Return NameOf([TextLimitSuffix])
        End Function
        Public Shared Function [TextMoveSourceFiles](ParamArray args As Object()) As String
            Return NameOf([TextMoveSourceFiles])
        End Function
        Public Shared Function [TextNo](ParamArray args As Object()) As String
            Return NameOf([TextNo])
        End Function
        Public Shared Function [TextNoComment](ParamArray args As Object()) As String
            Return NameOf([TextNoComment])
        End Function
        Public Shared Function [TextNone](ParamArray args As Object()) As String
            Return NameOf([TextNone])
        End Function
        Public Shared Function [TextNtfsDoNotMigrate](ParamArray args As Object()) As String
            Return NameOf([TextNtfsDoNotMigrate])
        End Function
        Public Shared Function [TextNtfsMigrate](ParamArray args As Object()) As String
            Return NameOf([TextNtfsMigrate])
        End Function
        Public Shared Function [TextPeriodPrefix](ParamArray args As Object()) As String
            Return NameOf([TextPeriodPrefix])
        End Function
        Public Shared Function [TextPrefix](ParamArray args As Object()) As String
            Return NameOf([TextPrefix])
        End Function
        Public Shared Function [TextPreserveFolderStructure](ParamArray args As Object()) As String
            Return NameOf([TextPreserveFolderStructure])
        End Function
        Public Shared Function [TextPublished](ParamArray args As Object()) As String
            Return NameOf([TextPublished])
        End Function
        Public Shared Function [TextRenameSourceFiles](ParamArray args As Object()) As String
            Return NameOf([TextRenameSourceFiles])
        End Function
        Public Shared Function [TextReportHeadingAccountPrefix](ParamArray args As Object()) As String
            Return NameOf([TextReportHeadingAccountPrefix])
        End Function
        Public Shared Function [TextReportHeadingSuffix](ParamArray args As Object()) As String
            Return NameOf([TextReportHeadingSuffix])
        End Function
        Public Shared Function [TextReportHeadingUserPrefix](ParamArray args As Object()) As String
            Return NameOf([TextReportHeadingUserPrefix])
        End Function
        Public Shared Function [TextRunAsCurrentUser](ParamArray args As Object()) As String
            Return NameOf([TextRunAsCurrentUser])
        End Function
        Public Shared Function [TextRunAsOnlineAccount](ParamArray args As Object()) As String
            Return NameOf([TextRunAsOnlineAccount])
        End Function
        Public Shared Function [TextRunAsScheduleAccount](ParamArray args As Object()) As String
            Return NameOf([TextRunAsScheduleAccount])
        End Function
        Public Shared Function [TextRunAsScheduleUserPrefix](ParamArray args As Object()) As String
            Return NameOf([TextRunAsScheduleUserPrefix])
        End Function
        Public Shared Function [TextRunAsScheduleUserSuffix](ParamArray args As Object()) As String
            Return NameOf([TextRunAsScheduleUserSuffix])
        End Function
        Public Shared Function [TextRunAsUserPrefix](ParamArray args As Object()) As String
            Return NameOf([TextRunAsUserPrefix])
        End Function
        Public Shared Function [TextRunAsUserSuffix](ParamArray args As Object()) As String
            Return NameOf([TextRunAsUserSuffix])
        End Function
        Public Shared Function [TextSharePermissionsExclude](ParamArray args As Object()) As String
            Return NameOf([TextSharePermissionsExclude])
        End Function
        Public Shared Function [TextSharePermissionsInclude](ParamArray args As Object()) As String
            Return NameOf([TextSharePermissionsInclude])
        End Function
        Public Shared Function [TextSinceLastRun](ParamArray args As Object()) As String
            Return NameOf([TextSinceLastRun])
        End Function
        Public Shared Function [TextSinceLastSuccessfulRun](ParamArray args As Object()) As String
            Return NameOf([TextSinceLastSuccessfulRun])
        End Function
        Public Shared Function [TextSkipFolders](ParamArray args As Object()) As String
            Return NameOf([TextSkipFolders])
        End Function
        Public Shared Function [TextSuffix](ParamArray args As Object()) As String
            Return NameOf([TextSuffix])
        End Function
        Public Shared Function [TextSuffixOnly](ParamArray args As Object()) As String
            Return NameOf([TextSuffixOnly])
        End Function
        Public Shared Function [TextUpdateExistingOnlyNo](ParamArray args As Object()) As String
            Return NameOf([TextUpdateExistingOnlyNo])
        End Function
        Public Shared Function [TextUpdateExistingOnlyYes](ParamArray args As Object()) As String
            Return NameOf([TextUpdateExistingOnlyYes])
        End Function
        Public Shared Function [TextYes](ParamArray args As Object()) As String
            Return NameOf([TextYes])
        End Function
        Public Shared Function [TheText](ParamArray args As Object()) As String
            Return NameOf([TheText])
        End Function
        Public Shared Function [Thursday](ParamArray args As Object()) As String
            Return NameOf([Thursday])
        End Function
        Public Shared Function [TimeFormat](ParamArray args As Object()) As String
            Return NameOf([TimeFormat])
        End Function
        Public Shared Function [TitleLabelName](ParamArray args As Object()) As String
            Return NameOf([TitleLabelName])
        End Function
        Public Shared Function [TitleLabelTextKey](ParamArray args As Object()) As String
            Return NameOf([TitleLabelTextKey])
        End Function
        Public Shared Function [TitlePanelName](ParamArray args As Object()) As String
            Return NameOf([TitlePanelName])
        End Function
        Public Shared Function [ToolStrip1Name](ParamArray args As Object()) As String
            Return NameOf([ToolStrip1Name])
        End Function
        Public Shared Function [ToolStripLabel1Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripLabel1Name])
        End Function
        Public Shared Function [ToolStripLabel1Text](ParamArray args As Object()) As String
            Return NameOf([ToolStripLabel1Text])
        End Function
        Public Shared Function [ToolStripLabel2Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripLabel2Name])
        End Function
        Public Shared Function [ToolStripLabel5Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripLabel5Name])
        End Function
        Public Shared Function [ToolStripSeparator1Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripSeparator1Name])
        End Function
        Public Shared Function [ToolStripSeparator2Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripSeparator2Name])
        End Function
        Public Shared Function [ToolStripSeparator3Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripSeparator3Name])
        End Function
        Public Shared Function [ToolStripSeparator5Name](ParamArray args As Object()) As String
            Return NameOf([ToolStripSeparator5Name])
        End Function
        Public Shared Function [TopLevelDomainCannotBemapped1](ParamArray args As Object()) As String
            Return NameOf([TopLevelDomainCannotBemapped1])
        End Function
        Public Shared Function [TopLevelDomainCannotBemapped2](ParamArray args As Object()) As String
            Return NameOf([TopLevelDomainCannotBemapped2])
        End Function
        Public Shared Function [TotalColumn](ParamArray args As Object()) As String
            Return NameOf([TotalColumn])
        End Function
        Public Shared Function [TotalHeader](ParamArray args As Object()) As String
            Return NameOf([TotalHeader])
        End Function
        Public Shared Function [TotalSizeColumn](ParamArray args As Object()) As String
            Return NameOf([TotalSizeColumn])
        End Function
        Public Shared Function [TotalSizeHeader](ParamArray args As Object()) As String
            Return NameOf([TotalSizeHeader])
        End Function
        Public Shared Function [TotalSizeToMigrateLabelName](ParamArray args As Object()) As String
            Return NameOf([TotalSizeToMigrateLabelName])
        End Function
        Public Shared Function [TotalSizeToMigrateLabelText](ParamArray args As Object()) As String
            Return NameOf([TotalSizeToMigrateLabelText])
        End Function
        Public Shared Function [TotalUsage_Lib_Folder_I](ParamArray args As Object()) As String
            Return NameOf([TotalUsage_Lib_Folder_I])
        End Function
        Public Shared Function [TraversalName](ParamArray args As Object()) As String
            Return NameOf([TraversalName])
        End Function
        Public Shared Function [Tuesday](ParamArray args As Object()) As String
            Return NameOf([Tuesday])
        End Function
        Public Shared Function [TypeColumnText](ParamArray args As Object()) As String
            Return NameOf([TypeColumnText])
        End Function
        Public Shared Function [UncheckedCellValue](ParamArray args As Object()) As String
            Return NameOf([UncheckedCellValue])
        End Function
        Public Shared Function [UnprocessedColumn](ParamArray args As Object()) As String
            Return NameOf([UnprocessedColumn])
        End Function
        Public Shared Function [UnprocessedHeader](ParamArray args As Object()) As String
            Return NameOf([UnprocessedHeader])
        End Function
        Public Shared Function [UpdateImageListText](ParamArray args As Object()) As String
            Return NameOf([UpdateImageListText])
        End Function
        Public Shared Function [UpdateItemListError](ParamArray args As Object()) As String
            Return NameOf([UpdateItemListError])
        End Function
        Public Shared Function [UpdateRunAsError](ParamArray args As Object()) As String
            Return NameOf([UpdateRunAsError])
        End Function
        Public Shared Function [UpdateSelectionsLogMethod](ParamArray args As Object()) As String
            Return NameOf([UpdateSelectionsLogMethod])
        End Function
        Public Shared Function [UpdateSelectionsProcess](ParamArray args As Object()) As String
            Return NameOf([UpdateSelectionsProcess])
        End Function
        Public Shared Function [UpdatingSelectionsStatus](ParamArray args As Object()) As String
            Return NameOf([UpdatingSelectionsStatus])
        End Function
        Public Shared Function [UpgradationCompletedDetails](ParamArray args As Object()) As String
            Return NameOf([UpgradationCompletedDetails])
        End Function
        Public Shared Function [UpgradationErrorCategory](ParamArray args As Object()) As String
            Return NameOf([UpgradationErrorCategory])
        End Function
        Public Shared Function [UpgradationFailed](ParamArray args As Object()) As String
            Return NameOf([UpgradationFailed])
        End Function
        Public Shared Function [UpgradationSuccessfullyCompleted](ParamArray args As Object()) As String
            Return NameOf([UpgradationSuccessfullyCompleted])
        End Function
        Public Shared Function [UploadFileCount_](ParamArray args As Object()) As String
            Return NameOf([UploadFileCount_])
        End Function
        Public Shared Function [UploadFileCount_Lib](ParamArray args As Object()) As String
            Return NameOf([UploadFileCount_Lib])
        End Function
        Public Shared Function [UploadFileSize_](ParamArray args As Object()) As String
            Return NameOf([UploadFileSize_])
        End Function
        Public Shared Function [UploadFileSize_Lib](ParamArray args As Object()) As String
            Return NameOf([UploadFileSize_Lib])
        End Function
        Public Shared Function [UseFunctionGroup](ParamArray args As Object()) As String
            Return NameOf([UseFunctionGroup])
        End Function
        Public Shared Function [UseValueInCsvFileOption](ParamArray args As Object()) As String
            Return NameOf([UseValueInCsvFileOption])
        End Function
        Public Shared Function [UserContextPanelName](ParamArray args As Object()) As String
            Return NameOf([UserContextPanelName])
        End Function
        Public Shared Function [UserCredentialPanelName](ParamArray args As Object()) As String
            Return NameOf([UserCredentialPanelName])
        End Function
        Public Shared Function [UserDomainVariable](ParamArray args As Object()) As String
            Return NameOf([UserDomainVariable])
        End Function
        Public Shared Function [UserFolderDummyKey](ParamArray args As Object()) As String
            Return NameOf([UserFolderDummyKey])
        End Function
        Public Shared Function [UserFolderDummyText](ParamArray args As Object()) As String
            Return NameOf([UserFolderDummyText])
        End Function
        Public Shared Function [UserFolderKey](ParamArray args As Object()) As String
            Return NameOf([UserFolderKey])
        End Function
        Public Shared Function [UserFolderText](ParamArray args As Object()) As String
            Return NameOf([UserFolderText])
        End Function
        Public Shared Function [UserMap_TargetLoginProcess](ParamArray args As Object()) As String
            Return NameOf([UserMap_TargetLoginProcess])
        End Function
        Public Shared Function [UserMapping](ParamArray args As Object()) As String
            Return NameOf([UserMapping])
        End Function
        Public Shared Function [UserMappingConfigPath](ParamArray args As Object()) As String
            Return NameOf([UserMappingConfigPath])
        End Function
        Public Shared Function [UserMappingsGroupName](ParamArray args As Object()) As String
            Return NameOf([UserMappingsGroupName])
        End Function
        Public Shared Function [UserNameLabelName](ParamArray args As Object()) As String
            Return NameOf([UserNameLabelName])
        End Function
        Public Shared Function [UserNameLabelText](ParamArray args As Object()) As String
            Return NameOf([UserNameLabelText])
        End Function
        Public Shared Function [UserNameVariable](ParamArray args As Object()) As String
            Return NameOf([UserNameVariable])
        End Function
        Public Shared Function [UserPropertyType](ParamArray args As Object()) As String
            Return NameOf([UserPropertyType])
        End Function
        Public Shared Function [UserVariableName](ParamArray args As Object()) As String
            Return NameOf([UserVariableName])
        End Function
        Public Shared Function [User_Already_Mapped_Message_1](ParamArray args As Object()) As String
            Return NameOf([User_Already_Mapped_Message_1])
        End Function
        Public Shared Function [UsersCountLabelName](ParamArray args As Object()) As String
            Return NameOf([UsersCountLabelName])
        End Function
        Public Shared Function [UsersMapping](ParamArray args As Object()) As String
            Return NameOf([UsersMapping])
        End Function
        Public Shared Function [UsersMappingHeading](ParamArray args As Object()) As String
            Return NameOf([UsersMappingHeading])
        End Function
        Public Shared Function [VIEW_NAME](ParamArray args As Object()) As String
            Return NameOf([VIEW_NAME])
        End Function
        Public Shared Function [VIEW_TITLE](ParamArray args As Object()) As String
            Return NameOf([VIEW_TITLE])
        End Function
        Public Shared Function [ValidateColumnMappingError](ParamArray args As Object()) As String
            Return NameOf([ValidateColumnMappingError])
        End Function
        Public Shared Function [ValidateDataProcess](ParamArray args As Object()) As String
            Return NameOf([ValidateDataProcess])
        End Function
        Public Shared Function [ValidateSourceError](ParamArray args As Object()) As String
            Return NameOf([ValidateSourceError])
        End Function
        Public Shared Function [ValidationMessageTitle](ParamArray args As Object()) As String
            Return NameOf([ValidationMessageTitle])
        End Function
        Public Shared Function [ValidationTitle](ParamArray args As Object()) As String
            Return NameOf([ValidationTitle])
        End Function
        Public Shared Function [ValueMemberName](ParamArray args As Object()) As String
            Return NameOf([ValueMemberName])
        End Function
        Public Shared Function [VerifyMapExportOption](ParamArray args As Object()) As String
            Return NameOf([VerifyMapExportOption])
        End Function
        Public Shared Function [Version5FileDoesNotExist](ParamArray args As Object()) As String
            Return NameOf([Version5FileDoesNotExist])
        End Function
        Public Shared Function [Version5FolderDoesNotExist](ParamArray args As Object()) As String
            Return NameOf([Version5FolderDoesNotExist])
        End Function
        Public Shared Function [Version5Text](ParamArray args As Object()) As String
            Return NameOf([Version5Text])
        End Function
        Public Shared Function [Version6Text](ParamArray args As Object()) As String
            Return NameOf([Version6Text])
        End Function
        Public Shared Function [VersionColumnText](ParamArray args As Object()) As String
            Return NameOf([VersionColumnText])
        End Function
        Public Shared Function [VersionPrefix](ParamArray args As Object()) As String
            Return NameOf([VersionPrefix])
        End Function
        Public Shared Function [ViewDetailsToolTip](ParamArray args As Object()) As String
            Return NameOf([ViewDetailsToolTip])
        End Function
        Public Shared Function [ViewIconColumn](ParamArray args As Object()) As String
            Return NameOf([ViewIconColumn])
        End Function
        Public Shared Function [ViewIconHeader](ParamArray args As Object()) As String
            Return NameOf([ViewIconHeader])
        End Function
        Public Shared Function [ViewItem](ParamArray args As Object()) As String
            Return NameOf([ViewItem])
        End Function
        Public Shared Function [ViewLoadError](ParamArray args As Object()) As String
            Return NameOf([ViewLoadError])
        End Function
        Public Shared Function [WarningTitle](ParamArray args As Object()) As String
            Return NameOf([WarningTitle])
        End Function
        Public Shared Function [Wednesday](ParamArray args As Object()) As String
            Return NameOf([Wednesday])
        End Function
        Public Shared Function [Weekly](ParamArray args As Object()) As String
            Return NameOf([Weekly])
        End Function
        Public Shared Function [WeeklyTaskName](ParamArray args As Object()) As String
            Return NameOf([WeeklyTaskName])
        End Function
        Public Shared Function [WeeksText](ParamArray args As Object()) As String
            Return NameOf([WeeksText])
        End Function
        Public Shared Function [WhenIdle](ParamArray args As Object()) As String
            Return NameOf([WhenIdle])
        End Function
        Public Shared Function [WikiExportOption](ParamArray args As Object()) As String
            Return NameOf([WikiExportOption])
        End Function
        Public Shared Function [WorkflowLogColumns](ParamArray args As Object()) As String
            Return NameOf([WorkflowLogColumns])
        End Function
        Public Shared Function [WriteErrorCaption](ParamArray args As Object()) As String
            Return NameOf([WriteErrorCaption])
        End Function
        Public Shared Function [XmlFileExtension](ParamArray args As Object()) As String
            Return NameOf([XmlFileExtension])
        End Function
        Public Shared Function [YesLabel](ParamArray args As Object()) As String
            Return NameOf([YesLabel])
        End Function
        Public Shared Function [YesText](ParamArray args As Object()) As String
            Return NameOf([YesText])
        End Function
        Public Shared Function [ZeroValue](ParamArray args As Object()) As String
            Return NameOf([ZeroValue])
        End Function
        Public Shared Function [cmDestinationValue](ParamArray args As Object()) As String
            Return NameOf([cmDestinationValue])
        End Function
        Public Shared Function [cmSourceValue](ParamArray args As Object()) As String
            Return NameOf([cmSourceValue])
        End Function
        Public Shared Function [colLogDescriptionHeader](ParamArray args As Object()) As String
            Return NameOf([colLogDescriptionHeader])
        End Function
        Public Shared Function [colLogErrorDateHeader](ParamArray args As Object()) As String
            Return NameOf([colLogErrorDateHeader])
        End Function
        Public Shared Function [colLogMessageHeader](ParamArray args As Object()) As String
            Return NameOf([colLogMessageHeader])
        End Function
        Public Shared Function [colLogMessageKey](ParamArray args As Object()) As String
            Return NameOf([colLogMessageKey])
        End Function
        Public Shared Function [colLogObjectDetailsHeader](ParamArray args As Object()) As String
            Return NameOf([colLogObjectDetailsHeader])
        End Function
        Public Shared Function [colObjNameHeader](ParamArray args As Object()) As String
            Return NameOf([colObjNameHeader])
        End Function
        Public Shared Function [colPropertiesPropertyHeader](ParamArray args As Object()) As String
            Return NameOf([colPropertiesPropertyHeader])
        End Function
        Public Shared Function [colSizeHeader](ParamArray args As Object()) As String
            Return NameOf([colSizeHeader])
        End Function
        Public Shared Function [colStatusHeader](ParamArray args As Object()) As String
            Return NameOf([colStatusHeader])
        End Function
        Public Shared Function [colTimeStamp](ParamArray args As Object()) As String
            Return NameOf([colTimeStamp])
        End Function
        Public Shared Function [colTimeStampHeader](ParamArray args As Object()) As String
            Return NameOf([colTimeStampHeader])
        End Function
        Public Shared Function [colTypeHeader](ParamArray args As Object()) As String
            Return NameOf([colTypeHeader])
        End Function
        Public Shared Function [dow](ParamArray args As Object()) As String
            Return NameOf([dow])
        End Function
        Public Shared Function [dph](ParamArray args As Object()) As String
            Return NameOf([dph])
        End Function
        Public Shared Function [dpi](ParamArray args As Object()) As String
            Return NameOf([dpi])
        End Function
        Public Shared Function [dpj](ParamArray args As Object()) As String
            Return NameOf([dpj])
        End Function
        Public Shared Function [dpk](ParamArray args As Object()) As String
            Return NameOf([dpk])
        End Function
        Public Shared Function [dpm](ParamArray args As Object()) As String
            Return NameOf([dpm])
        End Function
        Public Shared Function [dpo](ParamArray args As Object()) As String
            Return NameOf([dpo])
        End Function
        Public Shared Function [dpq](ParamArray args As Object()) As String
            Return NameOf([dpq])
        End Function
        Public Shared Function [dps](ParamArray args As Object()) As String
            Return NameOf([dps])
        End Function
        Public Shared Function [dpt](ParamArray args As Object()) As String
            Return NameOf([dpt])
        End Function
        Public Shared Function [dqa](ParamArray args As Object()) As String
            Return NameOf([dqa])
        End Function
        Public Shared Function [dqz](ParamArray args As Object()) As String
            Return NameOf([dqz])
        End Function
        Public Shared Function [dre](ParamArray args As Object()) As String
            Return NameOf([dre])
        End Function
        Public Shared Function [drg](ParamArray args As Object()) As String
            Return NameOf([drg])
        End Function
        Public Shared Function [drl](ParamArray args As Object()) As String
            Return NameOf([drl])
        End Function
        Public Shared Function [drm](ParamArray args As Object()) As String
            Return NameOf([drm])
        End Function
        Public Shared Function [dro](ParamArray args As Object()) As String
            Return NameOf([dro])
        End Function
        Public Shared Function [drp](ParamArray args As Object()) As String
            Return NameOf([drp])
        End Function
        Public Shared Function [drs](ParamArray args As Object()) As String
            Return NameOf([drs])
        End Function
        Public Shared Function [drw](ParamArray args As Object()) As String
            Return NameOf([drw])
        End Function
        Public Shared Function [dsb](ParamArray args As Object()) As String
            Return NameOf([dsb])
        End Function
        Public Shared Function [dse](ParamArray args As Object()) As String
            Return NameOf([dse])
        End Function
        Public Shared Function [dsh](ParamArray args As Object()) As String
            Return NameOf([dsh])
        End Function
        Public Shared Function [dsj](ParamArray args As Object()) As String
            Return NameOf([dsj])
        End Function
        Public Shared Function [dsk](ParamArray args As Object()) As String
            Return NameOf([dsk])
        End Function
        Public Shared Function [dso](ParamArray args As Object()) As String
            Return NameOf([dso])
        End Function
        Public Shared Function [dsp](ParamArray args As Object()) As String
            Return NameOf([dsp])
        End Function
        Public Shared Function [dsu](ParamArray args As Object()) As String
            Return NameOf([dsu])
        End Function
        Public Shared Function [dsv](ParamArray args As Object()) As String
            Return NameOf([dsv])
        End Function
        Public Shared Function [dsx](ParamArray args As Object()) As String
            Return NameOf([dsx])
        End Function
        Public Shared Function [dsy](ParamArray args As Object()) As String
            Return NameOf([dsy])
        End Function
        Public Shared Function [dte](ParamArray args As Object()) As String
            Return NameOf([dte])
        End Function
        Public Shared Function [dtf](ParamArray args As Object()) As String
            Return NameOf([dtf])
        End Function
        Public Shared Function [dth](ParamArray args As Object()) As String
            Return NameOf([dth])
        End Function
        Public Shared Function [dtr](ParamArray args As Object()) As String
            Return NameOf([dtr])
        End Function
        Public Shared Function [dts](ParamArray args As Object()) As String
            Return NameOf([dts])
        End Function
        Public Shared Function [dtv](ParamArray args As Object()) As String
            Return NameOf([dtv])
        End Function
        Public Shared Function [dtw](ParamArray args As Object()) As String
            Return NameOf([dtw])
        End Function
        Public Shared Function [dtx](ParamArray args As Object()) As String
            Return NameOf([dtx])
        End Function
        Public Shared Function [dty](ParamArray args As Object()) As String
            Return NameOf([dty])
        End Function
        Public Shared Function [dtz](ParamArray args As Object()) As String
            Return NameOf([dtz])
        End Function
        Public Shared Function [duc](ParamArray args As Object()) As String
            Return NameOf([duc])
        End Function
        Public Shared Function [dug](ParamArray args As Object()) As String
            Return NameOf([dug])
        End Function
        Public Shared Function [dun](ParamArray args As Object()) As String
            Return NameOf([dun])
        End Function
        Public Shared Function [duo](ParamArray args As Object()) As String
            Return NameOf([duo])
        End Function
        Public Shared Function [dup](ParamArray args As Object()) As String
            Return NameOf([dup])
        End Function
        Public Shared Function [duq](ParamArray args As Object()) As String
            Return NameOf([duq])
        End Function
        Public Shared Function [dur](ParamArray args As Object()) As String
            Return NameOf([dur])
        End Function
        Public Shared Function [dus](ParamArray args As Object()) As String
            Return NameOf([dus])
        End Function
        Public Shared Function [dut](ParamArray args As Object()) As String
            Return NameOf([dut])
        End Function
        Public Shared Function [duu](ParamArray args As Object()) As String
            Return NameOf([duu])
        End Function
        Public Shared Function [duv](ParamArray args As Object()) As String
            Return NameOf([duv])
        End Function
        Public Shared Function [duw](ParamArray args As Object()) As String
            Return NameOf([duw])
        End Function
        Public Shared Function [dux](ParamArray args As Object()) As String
            Return NameOf([dux])
        End Function
        Public Shared Function [duy](ParamArray args As Object()) As String
            Return NameOf([duy])
        End Function
        Public Shared Function [duz](ParamArray args As Object()) As String
            Return NameOf([duz])
        End Function
        Public Shared Function [dva](ParamArray args As Object()) As String
            Return NameOf([dva])
        End Function
        Public Shared Function [dvb](ParamArray args As Object()) As String
            Return NameOf([dvb])
        End Function
        Public Shared Function [dvc](ParamArray args As Object()) As String
            Return NameOf([dvc])
        End Function
        Public Shared Function [dvd](ParamArray args As Object()) As String
            Return NameOf([dvd])
        End Function
        Public Shared Function [dve](ParamArray args As Object()) As String
            Return NameOf([dve])
        End Function
        Public Shared Function [dvf](ParamArray args As Object()) As String
            Return NameOf([dvf])
        End Function
        Public Shared Function [dvg](ParamArray args As Object()) As String
            Return NameOf([dvg])
        End Function
        Public Shared Function [dvh](ParamArray args As Object()) As String
            Return NameOf([dvh])
        End Function
        Public Shared Function [dvi](ParamArray args As Object()) As String
            Return NameOf([dvi])
        End Function
        Public Shared Function [dvj](ParamArray args As Object()) As String
            Return NameOf([dvj])
        End Function
        Public Shared Function [dvk](ParamArray args As Object()) As String
            Return NameOf([dvk])
        End Function
        Public Shared Function [dvl](ParamArray args As Object()) As String
            Return NameOf([dvl])
        End Function
        Public Shared Function [dvn](ParamArray args As Object()) As String
            Return NameOf([dvn])
        End Function
        Public Shared Function [dvo](ParamArray args As Object()) As String
            Return NameOf([dvo])
        End Function
        Public Shared Function [dvp](ParamArray args As Object()) As String
            Return NameOf([dvp])
        End Function
        Public Shared Function [dvq](ParamArray args As Object()) As String
            Return NameOf([dvq])
        End Function
        Public Shared Function [dvr](ParamArray args As Object()) As String
            Return NameOf([dvr])
        End Function
        Public Shared Function [dvs](ParamArray args As Object()) As String
            Return NameOf([dvs])
        End Function
        Public Shared Function [dvt](ParamArray args As Object()) As String
            Return NameOf([dvt])
        End Function
        Public Shared Function [dvu](ParamArray args As Object()) As String
            Return NameOf([dvu])
        End Function
        Public Shared Function [dvv](ParamArray args As Object()) As String
            Return NameOf([dvv])
        End Function
        Public Shared Function [dvw](ParamArray args As Object()) As String
            Return NameOf([dvw])
        End Function
        Public Shared Function [dvx](ParamArray args As Object()) As String
            Return NameOf([dvx])
        End Function
        Public Shared Function [dvy](ParamArray args As Object()) As String
            Return NameOf([dvy])
        End Function
        Public Shared Function [dvz](ParamArray args As Object()) As String
            Return NameOf([dvz])
        End Function
        Public Shared Function [dwa](ParamArray args As Object()) As String
            Return NameOf([dwa])
        End Function
        Public Shared Function [dwb](ParamArray args As Object()) As String
            Return NameOf([dwb])
        End Function
        Public Shared Function [dwc](ParamArray args As Object()) As String
            Return NameOf([dwc])
        End Function
        Public Shared Function [dwd](ParamArray args As Object()) As String
            Return NameOf([dwd])
        End Function
        Public Shared Function [dwe](ParamArray args As Object()) As String
            Return NameOf([dwe])
        End Function
        Public Shared Function [dwf](ParamArray args As Object()) As String
            Return NameOf([dwf])
        End Function
        Public Shared Function [dwg](ParamArray args As Object()) As String
            Return NameOf([dwg])
        End Function
        Public Shared Function [dwh](ParamArray args As Object()) As String
            Return NameOf([dwh])
        End Function
        Public Shared Function [dwi](ParamArray args As Object()) As String
            Return NameOf([dwi])
        End Function
        Public Shared Function [dwj](ParamArray args As Object()) As String
            Return NameOf([dwj])
        End Function
        Public Shared Function [dwk](ParamArray args As Object()) As String
            Return NameOf([dwk])
        End Function
        Public Shared Function [dwl](ParamArray args As Object()) As String
            Return NameOf([dwl])
        End Function
        Public Shared Function [dwm](ParamArray args As Object()) As String
            Return NameOf([dwm])
        End Function
        Public Shared Function [dwn](ParamArray args As Object()) As String
            Return NameOf([dwn])
        End Function
        Public Shared Function [dwo](ParamArray args As Object()) As String
            Return NameOf([dwo])
        End Function
        Public Shared Function [dwp](ParamArray args As Object()) As String
            Return NameOf([dwp])
        End Function
        Public Shared Function [dwq](ParamArray args As Object()) As String
            Return NameOf([dwq])
        End Function
        Public Shared Function [dwr](ParamArray args As Object()) As String
            Return NameOf([dwr])
        End Function
        Public Shared Function [dws](ParamArray args As Object()) As String
            Return NameOf([dws])
        End Function
        Public Shared Function [dwt](ParamArray args As Object()) As String
            Return NameOf([dwt])
        End Function
        Public Shared Function [dwu](ParamArray args As Object()) As String
            Return NameOf([dwu])
        End Function
        Public Shared Function [dyg](ParamArray args As Object()) As String
            Return NameOf([dyg])
        End Function
        Public Shared Function [dyj](ParamArray args As Object()) As String
            Return NameOf([dyj])
        End Function
        Public Shared Function [dyk](ParamArray args As Object()) As String
            Return NameOf([dyk])
        End Function
        Public Shared Function [dyl](ParamArray args As Object()) As String
            Return NameOf([dyl])
        End Function
        Public Shared Function [dym](ParamArray args As Object()) As String
            Return NameOf([dym])
        End Function
        Public Shared Function [dyn](ParamArray args As Object()) As String
            Return NameOf([dyn])
        End Function
        Public Shared Function [dyo](ParamArray args As Object()) As String
            Return NameOf([dyo])
        End Function
        Public Shared Function [dyp](ParamArray args As Object()) As String
            Return NameOf([dyp])
        End Function
        Public Shared Function [dyq](ParamArray args As Object()) As String
            Return NameOf([dyq])
        End Function
        Public Shared Function [dyr](ParamArray args As Object()) As String
            Return NameOf([dyr])
        End Function
        Public Shared Function [dys](ParamArray args As Object()) As String
            Return NameOf([dys])
        End Function
        Public Shared Function [dyt](ParamArray args As Object()) As String
            Return NameOf([dyt])
        End Function
        Public Shared Function [dyu](ParamArray args As Object()) As String
            Return NameOf([dyu])
        End Function
        Public Shared Function [dyv](ParamArray args As Object()) As String
            Return NameOf([dyv])
        End Function
        Public Shared Function [dyw](ParamArray args As Object()) As String
            Return NameOf([dyw])
        End Function
        Public Shared Function [dyx](ParamArray args As Object()) As String
            Return NameOf([dyx])
        End Function
        Public Shared Function [dyy](ParamArray args As Object()) As String
            Return NameOf([dyy])
        End Function
        Public Shared Function [dyz](ParamArray args As Object()) As String
            Return NameOf([dyz])
        End Function
        Public Shared Function [dza](ParamArray args As Object()) As String
            Return NameOf([dza])
        End Function
        Public Shared Function [dzb](ParamArray args As Object()) As String
            Return NameOf([dzb])
        End Function
        Public Shared Function [dzc](ParamArray args As Object()) As String
            Return NameOf([dzc])
        End Function
        Public Shared Function [dzd](ParamArray args As Object()) As String
            Return NameOf([dzd])
        End Function
        Public Shared Function [dze](ParamArray args As Object()) As String
            Return NameOf([dze])
        End Function
        Public Shared Function [dzf](ParamArray args As Object()) As String
            Return NameOf([dzf])
        End Function
        Public Shared Function [dzg](ParamArray args As Object()) As String
            Return NameOf([dzg])
        End Function
        Public Shared Function [dzh](ParamArray args As Object()) As String
            Return NameOf([dzh])
        End Function
        Public Shared Function [dzi](ParamArray args As Object()) As String
            Return NameOf([dzi])
        End Function
        Public Shared Function [dzj](ParamArray args As Object()) As String
            Return NameOf([dzj])
        End Function
        Public Shared Function [dzk](ParamArray args As Object()) As String
            Return NameOf([dzk])
        End Function
        Public Shared Function [dzl](ParamArray args As Object()) As String
            Return NameOf([dzl])
        End Function
        Public Shared Function [dzm](ParamArray args As Object()) As String
            Return NameOf([dzm])
        End Function
        Public Shared Function [dzq](ParamArray args As Object()) As String
            Return NameOf([dzq])
        End Function
        Public Shared Function [dzr](ParamArray args As Object()) As String
            Return NameOf([dzr])
        End Function
        Public Shared Function [dzs](ParamArray args As Object()) As String
            Return NameOf([dzs])
        End Function
        Public Shared Function [ebj](ParamArray args As Object()) As String
            Return NameOf([ebj])
        End Function
        Public Shared Function [ebw](ParamArray args As Object()) As String
            Return NameOf([ebw])
        End Function
        Public Shared Function [ecg](ParamArray args As Object()) As String
            Return NameOf([ecg])
        End Function
        Public Shared Function [ech](ParamArray args As Object()) As String
            Return NameOf([ech])
        End Function
        Public Shared Function [eck](ParamArray args As Object()) As String
            Return NameOf([eck])
        End Function
        Public Shared Function [ecs](ParamArray args As Object()) As String
            Return NameOf([ecs])
        End Function
        Public Shared Function [ecz](ParamArray args As Object()) As String
            Return NameOf([ecz])
        End Function
        Public Shared Function [edh](ParamArray args As Object()) As String
            Return NameOf([edh])
        End Function
        Public Shared Function [ees](ParamArray args As Object()) As String
            Return NameOf([ees])
        End Function
        Public Shared Function [efj](ParamArray args As Object()) As String
            Return NameOf([efj])
        End Function
        Public Shared Function [egg](ParamArray args As Object()) As String
            Return NameOf([egg])
        End Function
        Public Shared Function [egh](ParamArray args As Object()) As String
            Return NameOf([egh])
        End Function
        Public Shared Function [egi](ParamArray args As Object()) As String
            Return NameOf([egi])
        End Function
        Public Shared Function [egj](ParamArray args As Object()) As String
            Return NameOf([egj])
        End Function
        Public Shared Function [egk](ParamArray args As Object()) As String
            Return NameOf([egk])
        End Function
        Public Shared Function [egl](ParamArray args As Object()) As String
            Return NameOf([egl])
        End Function
        Public Shared Function [egm](ParamArray args As Object()) As String
            Return NameOf([egm])
        End Function
        Public Shared Function [egn](ParamArray args As Object()) As String
            Return NameOf([egn])
        End Function
        Public Shared Function [ego](ParamArray args As Object()) As String
            Return NameOf([ego])
        End Function
        Public Shared Function [egp](ParamArray args As Object()) As String
            Return NameOf([egp])
        End Function
        Public Shared Function [egq](ParamArray args As Object()) As String
            Return NameOf([egq])
        End Function
        Public Shared Function [egr](ParamArray args As Object()) As String
            Return NameOf([egr])
        End Function
        Public Shared Function [egs](ParamArray args As Object()) As String
            Return NameOf([egs])
        End Function
        Public Shared Function [egt](ParamArray args As Object()) As String
            Return NameOf([egt])
        End Function
        Public Shared Function [egu](ParamArray args As Object()) As String
            Return NameOf([egu])
        End Function
        Public Shared Function [egv](ParamArray args As Object()) As String
            Return NameOf([egv])
        End Function
        Public Shared Function [egw](ParamArray args As Object()) As String
            Return NameOf([egw])
        End Function
        Public Shared Function [egx](ParamArray args As Object()) As String
            Return NameOf([egx])
        End Function
        Public Shared Function [egy](ParamArray args As Object()) As String
            Return NameOf([egy])
        End Function
        Public Shared Function [egz](ParamArray args As Object()) As String
            Return NameOf([egz])
        End Function
        Public Shared Function [eha](ParamArray args As Object()) As String
            Return NameOf([eha])
        End Function
        Public Shared Function [ehb](ParamArray args As Object()) As String
            Return NameOf([ehb])
        End Function
        Public Shared Function [ehc](ParamArray args As Object()) As String
            Return NameOf([ehc])
        End Function
        Public Shared Function [ehd](ParamArray args As Object()) As String
            Return NameOf([ehd])
        End Function
        Public Shared Function [ehe](ParamArray args As Object()) As String
            Return NameOf([ehe])
        End Function
        Public Shared Function [ehf](ParamArray args As Object()) As String
            Return NameOf([ehf])
        End Function
        Public Shared Function [ehg](ParamArray args As Object()) As String
            Return NameOf([ehg])
        End Function
        Public Shared Function [ehh](ParamArray args As Object()) As String
            Return NameOf([ehh])
        End Function
        Public Shared Function [ehi](ParamArray args As Object()) As String
            Return NameOf([ehi])
        End Function
        Public Shared Function [ehj](ParamArray args As Object()) As String
            Return NameOf([ehj])
        End Function
        Public Shared Function [ehk](ParamArray args As Object()) As String
            Return NameOf([ehk])
        End Function
        Public Shared Function [ehl](ParamArray args As Object()) As String
            Return NameOf([ehl])
        End Function
        Public Shared Function [ehm](ParamArray args As Object()) As String
            Return NameOf([ehm])
        End Function
        Public Shared Function [ehn](ParamArray args As Object()) As String
            Return NameOf([ehn])
        End Function
        Public Shared Function [eho](ParamArray args As Object()) As String
            Return NameOf([eho])
        End Function
        Public Shared Function [ehp](ParamArray args As Object()) As String
            Return NameOf([ehp])
        End Function
        Public Shared Function [ehq](ParamArray args As Object()) As String
            Return NameOf([ehq])
        End Function
        Public Shared Function [ehr](ParamArray args As Object()) As String
            Return NameOf([ehr])
        End Function
        Public Shared Function [ehs](ParamArray args As Object()) As String
            Return NameOf([ehs])
        End Function
        Public Shared Function [eht](ParamArray args As Object()) As String
            Return NameOf([eht])
        End Function
        Public Shared Function [ehu](ParamArray args As Object()) As String
            Return NameOf([ehu])
        End Function
        Public Shared Function [ehv](ParamArray args As Object()) As String
            Return NameOf([ehv])
        End Function
        Public Shared Function [ehw](ParamArray args As Object()) As String
            Return NameOf([ehw])
        End Function
        Public Shared Function [ehx](ParamArray args As Object()) As String
            Return NameOf([ehx])
        End Function
        Public Shared Function [ehy](ParamArray args As Object()) As String
            Return NameOf([ehy])
        End Function
        Public Shared Function [ehz](ParamArray args As Object()) As String
            Return NameOf([ehz])
        End Function
        Public Shared Function [eia](ParamArray args As Object()) As String
            Return NameOf([eia])
        End Function
        Public Shared Function [eib](ParamArray args As Object()) As String
            Return NameOf([eib])
        End Function
        Public Shared Function [eic](ParamArray args As Object()) As String
            Return NameOf([eic])
        End Function
        Public Shared Function [eid](ParamArray args As Object()) As String
            Return NameOf([eid])
        End Function
        Public Shared Function [eie](ParamArray args As Object()) As String
            Return NameOf([eie])
        End Function
        Public Shared Function [eif](ParamArray args As Object()) As String
            Return NameOf([eif])
        End Function
        Public Shared Function [eig](ParamArray args As Object()) As String
            Return NameOf([eig])
        End Function
        Public Shared Function [eih](ParamArray args As Object()) As String
            Return NameOf([eih])
        End Function
        Public Shared Function [eii](ParamArray args As Object()) As String
            Return NameOf([eii])
        End Function
        Public Shared Function [eij](ParamArray args As Object()) As String
            Return NameOf([eij])
        End Function
        Public Shared Function [eik](ParamArray args As Object()) As String
            Return NameOf([eik])
        End Function
        Public Shared Function [eil](ParamArray args As Object()) As String
            Return NameOf([eil])
        End Function
        Public Shared Function [eim](ParamArray args As Object()) As String
            Return NameOf([eim])
        End Function
        Public Shared Function [ein](ParamArray args As Object()) As String
            Return NameOf([ein])
        End Function
        Public Shared Function [eio](ParamArray args As Object()) As String
            Return NameOf([eio])
        End Function
        Public Shared Function [eip](ParamArray args As Object()) As String
            Return NameOf([eip])
        End Function
        Public Shared Function [eiq](ParamArray args As Object()) As String
            Return NameOf([eiq])
        End Function
        Public Shared Function [eir](ParamArray args As Object()) As String
            Return NameOf([eir])
        End Function
        Public Shared Function [eis](ParamArray args As Object()) As String
            Return NameOf([eis])
        End Function
        Public Shared Function [eit](ParamArray args As Object()) As String
            Return NameOf([eit])
        End Function
        Public Shared Function [eiu](ParamArray args As Object()) As String
            Return NameOf([eiu])
        End Function
        Public Shared Function [eiv](ParamArray args As Object()) As String
            Return NameOf([eiv])
        End Function
        Public Shared Function [eiw](ParamArray args As Object()) As String
            Return NameOf([eiw])
        End Function
        Public Shared Function [eix](ParamArray args As Object()) As String
            Return NameOf([eix])
        End Function
        Public Shared Function [eiy](ParamArray args As Object()) As String
            Return NameOf([eiy])
        End Function
        Public Shared Function [eiz](ParamArray args As Object()) As String
            Return NameOf([eiz])
        End Function
        Public Shared Function [eja](ParamArray args As Object()) As String
            Return NameOf([eja])
        End Function
        Public Shared Function [ejb](ParamArray args As Object()) As String
            Return NameOf([ejb])
        End Function
        Public Shared Function [ejc](ParamArray args As Object()) As String
            Return NameOf([ejc])
        End Function
        Public Shared Function [ejd](ParamArray args As Object()) As String
            Return NameOf([ejd])
        End Function
        Public Shared Function [eje](ParamArray args As Object()) As String
            Return NameOf([eje])
        End Function
        Public Shared Function [ejf](ParamArray args As Object()) As String
            Return NameOf([ejf])
        End Function
        Public Shared Function [ejg](ParamArray args As Object()) As String
            Return NameOf([ejg])
        End Function
        Public Shared Function [ejh](ParamArray args As Object()) As String
            Return NameOf([ejh])
        End Function
        Public Shared Function [eji](ParamArray args As Object()) As String
            Return NameOf([eji])
        End Function
        Public Shared Function [ejj](ParamArray args As Object()) As String
            Return NameOf([ejj])
        End Function
        Public Shared Function [ejk](ParamArray args As Object()) As String
            Return NameOf([ejk])
        End Function
        Public Shared Function [ejl](ParamArray args As Object()) As String
            Return NameOf([ejl])
        End Function
        Public Shared Function [ejm](ParamArray args As Object()) As String
            Return NameOf([ejm])
        End Function
        Public Shared Function [ejn](ParamArray args As Object()) As String
            Return NameOf([ejn])
        End Function
        Public Shared Function [ejo](ParamArray args As Object()) As String
            Return NameOf([ejo])
        End Function
        Public Shared Function [ejp](ParamArray args As Object()) As String
            Return NameOf([ejp])
        End Function
        Public Shared Function [ejq](ParamArray args As Object()) As String
            Return NameOf([ejq])
        End Function
        Public Shared Function [ejr](ParamArray args As Object()) As String
            Return NameOf([ejr])
        End Function
        Public Shared Function [ejs](ParamArray args As Object()) As String
            Return NameOf([ejs])
        End Function
        Public Shared Function [ejt](ParamArray args As Object()) As String
            Return NameOf([ejt])
        End Function
        Public Shared Function [eju](ParamArray args As Object()) As String
            Return NameOf([eju])
        End Function
        Public Shared Function [ejv](ParamArray args As Object()) As String
            Return NameOf([ejv])
        End Function
        Public Shared Function [ejw](ParamArray args As Object()) As String
            Return NameOf([ejw])
        End Function
        Public Shared Function [ejx](ParamArray args As Object()) As String
            Return NameOf([ejx])
        End Function
        Public Shared Function [ekb](ParamArray args As Object()) As String
            Return NameOf([ekb])
        End Function
        Public Shared Function [ekg](ParamArray args As Object()) As String
            Return NameOf([ekg])
        End Function
        Public Shared Function [ekh](ParamArray args As Object()) As String
            Return NameOf([ekh])
        End Function
        Public Shared Function [ekj](ParamArray args As Object()) As String
            Return NameOf([ekj])
        End Function
        Public Shared Function [ekk](ParamArray args As Object()) As String
            Return NameOf([ekk])
        End Function
        Public Shared Function [ekl](ParamArray args As Object()) As String
            Return NameOf([ekl])
        End Function
        Public Shared Function [ekm](ParamArray args As Object()) As String
            Return NameOf([ekm])
        End Function
        Public Shared Function [ekn](ParamArray args As Object()) As String
            Return NameOf([ekn])
        End Function
        Public Shared Function [eko](ParamArray args As Object()) As String
            Return NameOf([eko])
        End Function
        Public Shared Function [ekp](ParamArray args As Object()) As String
            Return NameOf([ekp])
        End Function
        Public Shared Function [ekq](ParamArray args As Object()) As String
            Return NameOf([ekq])
        End Function
        Public Shared Function [ekr](ParamArray args As Object()) As String
            Return NameOf([ekr])
        End Function
        Public Shared Function [eks](ParamArray args As Object()) As String
            Return NameOf([eks])
        End Function
        Public Shared Function [ekt](ParamArray args As Object()) As String
            Return NameOf([ekt])
        End Function
        Public Shared Function [eku](ParamArray args As Object()) As String
            Return NameOf([eku])
        End Function
        Public Shared Function [ekv](ParamArray args As Object()) As String
            Return NameOf([ekv])
        End Function
        Public Shared Function [ekw](ParamArray args As Object()) As String
            Return NameOf([ekw])
        End Function
        Public Shared Function [ekx](ParamArray args As Object()) As String
            Return NameOf([ekx])
        End Function
        Public Shared Function [eky](ParamArray args As Object()) As String
            Return NameOf([eky])
        End Function
        Public Shared Function [ekz](ParamArray args As Object()) As String
            Return NameOf([ekz])
        End Function
        Public Shared Function [ela](ParamArray args As Object()) As String
            Return NameOf([ela])
        End Function
        Public Shared Function [elb](ParamArray args As Object()) As String
            Return NameOf([elb])
        End Function
        Public Shared Function [elc](ParamArray args As Object()) As String
            Return NameOf([elc])
        End Function
        Public Shared Function [eld](ParamArray args As Object()) As String
            Return NameOf([eld])
        End Function
        Public Shared Function [ele](ParamArray args As Object()) As String
            Return NameOf([ele])
        End Function
        Public Shared Function [elf](ParamArray args As Object()) As String
            Return NameOf([elf])
        End Function
        Public Shared Function [elg](ParamArray args As Object()) As String
            Return NameOf([elg])
        End Function
        Public Shared Function [elh](ParamArray args As Object()) As String
            Return NameOf([elh])
        End Function
        Public Shared Function [eli](ParamArray args As Object()) As String
            Return NameOf([eli])
        End Function
        Public Shared Function [elj](ParamArray args As Object()) As String
            Return NameOf([elj])
        End Function
        Public Shared Function [elk](ParamArray args As Object()) As String
            Return NameOf([elk])
        End Function
        Public Shared Function [ell](ParamArray args As Object()) As String
            Return NameOf([ell])
        End Function
        Public Shared Function [elm](ParamArray args As Object()) As String
            Return NameOf([elm])
        End Function
        Public Shared Function [eln](ParamArray args As Object()) As String
            Return NameOf([eln])
        End Function
        Public Shared Function [elo](ParamArray args As Object()) As String
            Return NameOf([elo])
        End Function
        Public Shared Function [elp](ParamArray args As Object()) As String
            Return NameOf([elp])
        End Function
        Public Shared Function [elq](ParamArray args As Object()) As String
            Return NameOf([elq])
        End Function
        Public Shared Function [elr](ParamArray args As Object()) As String
            Return NameOf([elr])
        End Function
        Public Shared Function [els](ParamArray args As Object()) As String
            Return NameOf([els])
        End Function
        Public Shared Function [elt](ParamArray args As Object()) As String
            Return NameOf([elt])
        End Function
        Public Shared Function [elu](ParamArray args As Object()) As String
            Return NameOf([elu])
        End Function
        Public Shared Function [elv](ParamArray args As Object()) As String
            Return NameOf([elv])
        End Function
        Public Shared Function [elw](ParamArray args As Object()) As String
            Return NameOf([elw])
        End Function
        Public Shared Function [elx](ParamArray args As Object()) As String
            Return NameOf([elx])
        End Function
        Public Shared Function [ely](ParamArray args As Object()) As String
            Return NameOf([ely])
        End Function
        Public Shared Function [elz](ParamArray args As Object()) As String
            Return NameOf([elz])
        End Function
        Public Shared Function [ema](ParamArray args As Object()) As String
            Return NameOf([ema])
        End Function
        Public Shared Function [emb](ParamArray args As Object()) As String
            Return NameOf([emb])
        End Function
        Public Shared Function [emc](ParamArray args As Object()) As String
            Return NameOf([emc])
        End Function
        Public Shared Function [emd](ParamArray args As Object()) As String
            Return NameOf([emd])
        End Function
        Public Shared Function [emf](ParamArray args As Object()) As String
            Return NameOf([emf])
        End Function
        Public Shared Function [emg](ParamArray args As Object()) As String
            Return NameOf([emg])
        End Function
        Public Shared Function [emh](ParamArray args As Object()) As String
            Return NameOf([emh])
        End Function
        Public Shared Function [emi](ParamArray args As Object()) As String
            Return NameOf([emi])
        End Function
        Public Shared Function [emk](ParamArray args As Object()) As String
            Return NameOf([emk])
        End Function
        Public Shared Function [eml](ParamArray args As Object()) As String
            Return NameOf([eml])
        End Function
        Public Shared Function [emz](ParamArray args As Object()) As String
            Return NameOf([emz])
        End Function
        Public Shared Function [ena](ParamArray args As Object()) As String
            Return NameOf([ena])
        End Function
        Public Shared Function [enb](ParamArray args As Object()) As String
            Return NameOf([enb])
        End Function
        Public Shared Function [enc](ParamArray args As Object()) As String
            Return NameOf([enc])
        End Function
        Public Shared Function [end](ParamArray args As Object()) As String
            Return NameOf([end])
        End Function
        Public Shared Function [ene](ParamArray args As Object()) As String
            Return NameOf([ene])
        End Function
        Public Shared Function [enf](ParamArray args As Object()) As String
            Return NameOf([enf])
        End Function
        Public Shared Function [eng](ParamArray args As Object()) As String
            Return NameOf([eng])
        End Function
        Public Shared Function [enh](ParamArray args As Object()) As String
            Return NameOf([enh])
        End Function
        Public Shared Function [eni](ParamArray args As Object()) As String
            Return NameOf([eni])
        End Function
        Public Shared Function [enj](ParamArray args As Object()) As String
            Return NameOf([enj])
        End Function
        Public Shared Function [enk](ParamArray args As Object()) As String
            Return NameOf([enk])
        End Function
        Public Shared Function [enl](ParamArray args As Object()) As String
            Return NameOf([enl])
        End Function
        Public Shared Function [enm](ParamArray args As Object()) As String
            Return NameOf([enm])
        End Function
        Public Shared Function [enn](ParamArray args As Object()) As String
            Return NameOf([enn])
        End Function
        Public Shared Function [eno](ParamArray args As Object()) As String
            Return NameOf([eno])
        End Function
        Public Shared Function [enp](ParamArray args As Object()) As String
            Return NameOf([enp])
        End Function
        Public Shared Function [enq](ParamArray args As Object()) As String
            Return NameOf([enq])
        End Function
        Public Shared Function [eoa](ParamArray args As Object()) As String
            Return NameOf([eoa])
        End Function
        Public Shared Function [eob](ParamArray args As Object()) As String
            Return NameOf([eob])
        End Function
        Public Shared Function [eoc](ParamArray args As Object()) As String
            Return NameOf([eoc])
        End Function
        Public Shared Function [eod](ParamArray args As Object()) As String
            Return NameOf([eod])
        End Function
        Public Shared Function [eoe](ParamArray args As Object()) As String
            Return NameOf([eoe])
        End Function
        Public Shared Function [eof](ParamArray args As Object()) As String
            Return NameOf([eof])
        End Function
        Public Shared Function [eog](ParamArray args As Object()) As String
            Return NameOf([eog])
        End Function
        Public Shared Function [eoh](ParamArray args As Object()) As String
            Return NameOf([eoh])
        End Function
        Public Shared Function [eoi](ParamArray args As Object()) As String
            Return NameOf([eoi])
        End Function
        Public Shared Function [eoj](ParamArray args As Object()) As String
            Return NameOf([eoj])
        End Function
        Public Shared Function [eok](ParamArray args As Object()) As String
            Return NameOf([eok])
        End Function
        Public Shared Function [eol](ParamArray args As Object()) As String
            Return NameOf([eol])
        End Function
        Public Shared Function [eom](ParamArray args As Object()) As String
            Return NameOf([eom])
        End Function
        Public Shared Function [eon](ParamArray args As Object()) As String
            Return NameOf([eon])
        End Function
        Public Shared Function [eoo](ParamArray args As Object()) As String
            Return NameOf([eoo])
        End Function
        Public Shared Function [fdw](ParamArray args As Object()) As String
            Return NameOf([fdw])
        End Function
        Public Shared Function [fkm](ParamArray args As Object()) As String
            Return NameOf([fkm])
        End Function
        Public Shared Function [fkn](ParamArray args As Object()) As String
            Return NameOf([fkn])
        End Function
        Public Shared Function [fko](ParamArray args As Object()) As String
            Return NameOf([fko])
        End Function
        Public Shared Function [fmh](ParamArray args As Object()) As String
            Return NameOf([fmh])
        End Function
        Public Shared Function [fne](ParamArray args As Object()) As String
            Return NameOf([fne])
        End Function
        Public Shared Function [fnf](ParamArray args As Object()) As String
            Return NameOf([fnf])
        End Function
        Public Shared Function [fng](ParamArray args As Object()) As String
            Return NameOf([fng])
        End Function
        Public Shared Function [fnh](ParamArray args As Object()) As String
            Return NameOf([fnh])
        End Function
        Public Shared Function [fni](ParamArray args As Object()) As String
            Return NameOf([fni])
        End Function
        Public Shared Function [fnj](ParamArray args As Object()) As String
            Return NameOf([fnj])
        End Function
        Public Shared Function [fnk](ParamArray args As Object()) As String
            Return NameOf([fnk])
        End Function
        Public Shared Function [fsc](ParamArray args As Object()) As String
            Return NameOf([fsc])
        End Function
        Public Shared Function [fxh](ParamArray args As Object()) As String
            Return NameOf([fxh])
        End Function
        Public Shared Function [fxi](ParamArray args As Object()) As String
            Return NameOf([fxi])
        End Function
        Public Shared Function [fxj](ParamArray args As Object()) As String
            Return NameOf([fxj])
        End Function
        Public Shared Function [fxk](ParamArray args As Object()) As String
            Return NameOf([fxk])
        End Function
        Public Shared Function [fxl](ParamArray args As Object()) As String
            Return NameOf([fxl])
        End Function
        Public Shared Function [fxm](ParamArray args As Object()) As String
            Return NameOf([fxm])
        End Function
        Public Shared Function [fxq](ParamArray args As Object()) As String
            Return NameOf([fxq])
        End Function
        Public Shared Function [fxr](ParamArray args As Object()) As String
            Return NameOf([fxr])
        End Function
        Public Shared Function [fxs](ParamArray args As Object()) As String
            Return NameOf([fxs])
        End Function
        Public Shared Function [fxt](ParamArray args As Object()) As String
            Return NameOf([fxt])
        End Function
        Public Shared Function [fxu](ParamArray args As Object()) As String
            Return NameOf([fxu])
        End Function
        Public Shared Function [fxx](ParamArray args As Object()) As String
            Return NameOf([fxx])
        End Function
        Public Shared Function [gbf](ParamArray args As Object()) As String
            Return NameOf([gbf])
        End Function
        Public Shared Function [gkq](ParamArray args As Object()) As String
            Return NameOf([gkq])
        End Function
        Public Shared Function [glu](ParamArray args As Object()) As String
            Return NameOf([glu])
        End Function
        Public Shared Function [glv](ParamArray args As Object()) As String
            Return NameOf([glv])
        End Function
        Public Shared Function [glw](ParamArray args As Object()) As String
            Return NameOf([glw])
        End Function
        Public Shared Function [glx](ParamArray args As Object()) As String
            Return NameOf([glx])
        End Function
        Public Shared Function [gly](ParamArray args As Object()) As String
            Return NameOf([gly])
        End Function
        Public Shared Function [glz](ParamArray args As Object()) As String
            Return NameOf([glz])
        End Function
        Public Shared Function [gma](ParamArray args As Object()) As String
            Return NameOf([gma])
        End Function
        Public Shared Function [gmb](ParamArray args As Object()) As String
            Return NameOf([gmb])
        End Function
        Public Shared Function [gmc](ParamArray args As Object()) As String
            Return NameOf([gmc])
        End Function
        Public Shared Function [gmd](ParamArray args As Object()) As String
            Return NameOf([gmd])
        End Function
        Public Shared Function [gme](ParamArray args As Object()) As String
            Return NameOf([gme])
        End Function
        Public Shared Function [gmf](ParamArray args As Object()) As String
            Return NameOf([gmf])
        End Function
        Public Shared Function [gmg](ParamArray args As Object()) As String
            Return NameOf([gmg])
        End Function
        Public Shared Function [gmh](ParamArray args As Object()) As String
            Return NameOf([gmh])
        End Function
        Public Shared Function [gmi](ParamArray args As Object()) As String
            Return NameOf([gmi])
        End Function
        Public Shared Function [gmj](ParamArray args As Object()) As String
            Return NameOf([gmj])
        End Function
        Public Shared Function [gmk](ParamArray args As Object()) As String
            Return NameOf([gmk])
        End Function
        Public Shared Function [gml](ParamArray args As Object()) As String
            Return NameOf([gml])
        End Function
        Public Shared Function [gmm](ParamArray args As Object()) As String
            Return NameOf([gmm])
        End Function
        Public Shared Function [gmn](ParamArray args As Object()) As String
            Return NameOf([gmn])
        End Function
        Public Shared Function [gmo](ParamArray args As Object()) As String
            Return NameOf([gmo])
        End Function
        Public Shared Function [ijt](ParamArray args As Object()) As String
            Return NameOf([ijt])
        End Function
        Public Shared Function [iju](ParamArray args As Object()) As String
            Return NameOf([iju])
        End Function
        Public Shared Function [ijv](ParamArray args As Object()) As String
            Return NameOf([ijv])
        End Function
        Public Shared Function [ijy](ParamArray args As Object()) As String
            Return NameOf([ijy])
        End Function
        Public Shared Function [ijz](ParamArray args As Object()) As String
            Return NameOf([ijz])
        End Function
        Public Shared Function [ªπ](ParamArray args As Object()) As String
            Return NameOf([ªπ])
        End Function
        Public Shared Function [ªρ](ParamArray args As Object()) As String
            Return NameOf([ªρ])
        End Function
        Public Shared Function [ªς](ParamArray args As Object()) As String
            Return NameOf([ªς])
        End Function
        Public Shared Function [ªσ](ParamArray args As Object()) As String
            Return NameOf([ªσ])
        End Function
        Public Shared Function [ªэ](ParamArray args As Object()) As String
            Return NameOf([ªэ])
        End Function
        Public Shared Function [ªю](ParamArray args As Object()) As String
            Return NameOf([ªю])
        End Function
        Public Shared Function [ªя](ParamArray args As Object()) As String
            Return NameOf([ªя])
        End Function
        Public Shared Function [ªё](ParamArray args As Object()) As String
            Return NameOf([ªё])
        End Function
        Public Shared Function [ªђ](ParamArray args As Object()) As String
            Return NameOf([ªђ])
        End Function
        Public Shared Function [ªѓ](ParamArray args As Object()) As String
            Return NameOf([ªѓ])
        End Function
        Public Shared Function [ªє](ParamArray args As Object()) As String
            Return NameOf([ªє])
        End Function
        Public Shared Function [ªѕ](ParamArray args As Object()) As String
            Return NameOf([ªѕ])
        End Function
        Public Shared Function [ªі](ParamArray args As Object()) As String
            Return NameOf([ªі])
        End Function
        Public Shared Function [ªї](ParamArray args As Object()) As String
            Return NameOf([ªї])
        End Function
        Public Shared Function [ªј](ParamArray args As Object()) As String
            Return NameOf([ªј])
        End Function
        Public Shared Function [ªљ](ParamArray args As Object()) As String
            Return NameOf([ªљ])
        End Function
        Public Shared Function [ªњ](ParamArray args As Object()) As String
            Return NameOf([ªњ])
        End Function
        Public Shared Function [ªћ](ParamArray args As Object()) As String
            Return NameOf([ªћ])
        End Function
        Public Shared Function [ªќ](ParamArray args As Object()) As String
            Return NameOf([ªќ])
        End Function
        Public Shared Function [ªў](ParamArray args As Object()) As String
            Return NameOf([ªў])
        End Function
        Public Shared Function [ªџ](ParamArray args As Object()) As String
            Return NameOf([ªџ])
        End Function
        Public Shared Function [ªҐ](ParamArray args As Object()) As String
            Return NameOf([ªҐ])
        End Function
        Public Shared Function [ªҒ](ParamArray args As Object()) As String
            Return NameOf([ªҒ])
        End Function
        Public Shared Function [ªҖ](ParamArray args As Object()) As String
            Return NameOf([ªҖ])
        End Function
        Public Shared Function [ªҚ](ParamArray args As Object()) As String
            Return NameOf([ªҚ])
        End Function
        Public Shared Function [ªҜ](ParamArray args As Object()) As String
            Return NameOf([ªҜ])
        End Function
        Public Shared Function [ªҢ](ParamArray args As Object()) As String
            Return NameOf([ªҢ])
        End Function
        Public Shared Function [Έ](ParamArray args As Object()) As String
            Return NameOf([Έ])
        End Function
        Public Shared Function [Γ](ParamArray args As Object()) As String
            Return NameOf([Γ])
        End Function
        Public Shared Function [Δ](ParamArray args As Object()) As String
            Return NameOf([Δ])
        End Function
        Public Shared Function [Ε](ParamArray args As Object()) As String
            Return NameOf([Ε])
        End Function
        Public Shared Function [Η](ParamArray args As Object()) As String
            Return NameOf([Η])
        End Function
        Public Shared Function [Θ](ParamArray args As Object()) As String
            Return NameOf([Θ])
        End Function
        Public Shared Function [Ι](ParamArray args As Object()) As String
            Return NameOf([Ι])
        End Function
        Public Shared Function [Κ](ParamArray args As Object()) As String
            Return NameOf([Κ])
        End Function
        Public Shared Function [Λ](ParamArray args As Object()) As String
            Return NameOf([Λ])
        End Function
        Public Shared Function [Μ](ParamArray args As Object()) As String
            Return NameOf([Μ])
        End Function
        Public Shared Function [Ξ](ParamArray args As Object()) As String
            Return NameOf([Ξ])
        End Function
        Public Shared Function [Ο](ParamArray args As Object()) As String
            Return NameOf([Ο])
        End Function
        Public Shared Function [Π](ParamArray args As Object()) As String
            Return NameOf([Π])
        End Function
        Public Shared Function [Ρ](ParamArray args As Object()) As String
            Return NameOf([Ρ])
        End Function
        Public Shared Function [Υ](ParamArray args As Object()) As String
            Return NameOf([Υ])
        End Function
        Public Shared Function [Φ](ParamArray args As Object()) As String
            Return NameOf([Φ])
        End Function
        Public Shared Function [Ω](ParamArray args As Object()) As String
            Return NameOf([Ω])
        End Function
        Public Shared Function [Ϋ](ParamArray args As Object()) As String
            Return NameOf([Ϋ])
        End Function
        Public Shared Function [ά](ParamArray args As Object()) As String
            Return NameOf([ά])
        End Function
        Public Shared Function [ή](ParamArray args As Object()) As String
            Return NameOf([ή])
        End Function
        Public Shared Function [ί](ParamArray args As Object()) As String
            Return NameOf([ί])
        End Function
        Public Shared Function [α](ParamArray args As Object()) As String
            Return NameOf([α])
        End Function
        Public Shared Function [ς](ParamArray args As Object()) As String
            Return NameOf([ς])
        End Function
        Public Shared Function [σ](ParamArray args As Object()) As String
            Return NameOf([σ])
        End Function
        Public Shared Function [χ](ParamArray args As Object()) As String
            Return NameOf([χ])
        End Function
        Public Shared Function [Б](ParamArray args As Object()) As String
            Return NameOf([Б])
        End Function
        Public Shared Function [В](ParamArray args As Object()) As String
            Return NameOf([В])
        End Function
        Public Shared Function [Г](ParamArray args As Object()) As String
            Return NameOf([Г])
        End Function
        Public Shared Function [Д](ParamArray args As Object()) As String
            Return NameOf([Д])
        End Function
        Public Shared Function [Е](ParamArray args As Object()) As String
            Return NameOf([Е])
        End Function
        Public Shared Function [Ж](ParamArray args As Object()) As String
            Return NameOf([Ж])
        End Function
        Public Shared Function [З](ParamArray args As Object()) As String
            Return NameOf([З])
        End Function
        Public Shared Function [И](ParamArray args As Object()) As String
            Return NameOf([И])
        End Function
        Public Shared Function [Т](ParamArray args As Object()) As String
            Return NameOf([Т])
        End Function
        Public Shared Function [й](ParamArray args As Object()) As String
            Return NameOf([й])
        End Function
        Public Shared Function [л](ParamArray args As Object()) As String
            Return NameOf([л])
        End Function
        Public Shared Function [м](ParamArray args As Object()) As String
            Return NameOf([м])
        End Function
        Public Shared Function [н](ParamArray args As Object()) As String
            Return NameOf([н])
        End Function
        Public Shared Function [о](ParamArray args As Object()) As String
            Return NameOf([о])
        End Function
        Public Shared Function [п](ParamArray args As Object()) As String
            Return NameOf([п])
        End Function
        Public Shared Function [р](ParamArray args As Object()) As String
            Return NameOf([р])
        End Function
        Public Shared Function [с](ParamArray args As Object()) As String
            Return NameOf([с])
        End Function
        Public Shared Function [у](ParamArray args As Object()) As String
            Return NameOf([у])
        End Function
        Public Shared Function [ф](ParamArray args As Object()) As String
            Return NameOf([ф])
        End Function
        Public Shared Function [ц](ParamArray args As Object()) As String
            Return NameOf([ц])
        End Function
        Public Shared Function [ч](ParamArray args As Object()) As String
            Return NameOf([ч])
        End Function
        Public Shared Function [ш](ParamArray args As Object()) As String
            Return NameOf([ш])
        End Function
        Public Shared Function [щ](ParamArray args As Object()) As String
            Return NameOf([щ])
        End Function
        Public Shared Function [ъ](ParamArray args As Object()) As String
            Return NameOf([ъ])
        End Function
        Public Shared Function [ы](ParamArray args As Object()) As String
            Return NameOf([ы])
        End Function
        Public Shared Function [җ](ParamArray args As Object()) As String
            Return NameOf([җ])
        End Function
        Public Shared Function [қ](ParamArray args As Object()) As String
            Return NameOf([қ])
        End Function
        Public Shared Function [Ү](ParamArray args As Object()) As String
            Return NameOf([Ү])
        End Function
        Public Shared Function [Һ](ParamArray args As Object()) As String
            Return NameOf([Һ])
        End Function
        Public Shared Function [Ө](ParamArray args As Object()) As String
            Return NameOf([Ө])
        End Function
    End Class
End Namespace

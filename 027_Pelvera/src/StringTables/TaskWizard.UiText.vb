' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder); gpc,
' which ImportForm's designer makes a Guid of, the empty Guid.

Namespace TaskWizard
    Public NotInheritable Class UiText
        Public Shared Function [ACTIVE_ACTIVITY_SUFFIX](ParamArray args As Object()) As String
            Return NameOf([ACTIVE_ACTIVITY_SUFFIX])
        End Function
        Public Shared Function [ACTIVE_LOG_SUFFIX](ParamArray args As Object()) As String
            Return NameOf([ACTIVE_LOG_SUFFIX])
        End Function
        Public Shared Function [ACTIVE_TASK_TYPE](ParamArray args As Object()) As String
            Return NameOf([ACTIVE_TASK_TYPE])
        End Function
        Public Shared Function [ACTIVITY_CATEGORY](ParamArray args As Object()) As String
            Return NameOf([ACTIVITY_CATEGORY])
        End Function
        Public Shared Function [ACTIVITY_LOG_FILE_EXTENSION](ParamArray args As Object()) As String
            Return NameOf([ACTIVITY_LOG_FILE_EXTENSION])
        End Function
        Public Shared Function [ACTIVITY_LOG_NAME](ParamArray args As Object()) As String
            Return NameOf([ACTIVITY_LOG_NAME])
        End Function
        Public Shared Function [ACTIVITY_SHEET_NAME](ParamArray args As Object()) As String
            Return NameOf([ACTIVITY_SHEET_NAME])
        End Function
        Public Shared Function [AConnectionProfileExists](ParamArray args As Object()) As String
            Return NameOf([AConnectionProfileExists])
        End Function
        Public Shared Function [ADSIObjectPath](ParamArray args As Object()) As String
            Return NameOf([ADSIObjectPath])
        End Function
        Public Shared Function [AccessDisabledTitle](ParamArray args As Object()) As String
            Return NameOf([AccessDisabledTitle])
        End Function
        Public Shared Function [AccessMatchLabel](ParamArray args As Object()) As String
            Return NameOf([AccessMatchLabel])
        End Function
        Public Shared Function [AccessNameFormat](ParamArray args As Object()) As String
            Return NameOf([AccessNameFormat])
        End Function
        Public Shared Function [AccessNamesLabel](ParamArray args As Object()) As String
            Return NameOf([AccessNamesLabel])
        End Function
        Public Shared Function [AccessRecordNamesLabel](ParamArray args As Object()) As String
            Return NameOf([AccessRecordNamesLabel])
        End Function
        Public Shared Function [AccessRecordsTitle](ParamArray args As Object()) As String
            Return NameOf([AccessRecordsTitle])
        End Function
        Public Shared Function [AccessSettingsTitle](ParamArray args As Object()) As String
            Return NameOf([AccessSettingsTitle])
        End Function
        Public Shared Function [AccountAlternatePrefix](ParamArray args As Object()) As String
            Return NameOf([AccountAlternatePrefix])
        End Function
        Public Shared Function [AccountLabel](ParamArray args As Object()) As String
            Return NameOf([AccountLabel])
        End Function
        Public Shared Function [AccountPrefix](ParamArray args As Object()) As String
            Return NameOf([AccountPrefix])
        End Function
        Public Shared Function [AccountSuffix](ParamArray args As Object()) As String
            Return NameOf([AccountSuffix])
        End Function
        Public Shared Function [ActionPanelName](ParamArray args As Object()) As String
            Return NameOf([ActionPanelName])
        End Function
        Public Shared Function [ActivityLogFileName](ParamArray args As Object()) As String
            Return NameOf([ActivityLogFileName])
        End Function
        Public Shared Function [ActivityReportMethodName](ParamArray args As Object()) As String
            Return NameOf([ActivityReportMethodName])
        End Function
        Public Shared Function [AddCommentItemErrorText](ParamArray args As Object()) As String
            Return NameOf([AddCommentItemErrorText])
        End Function
        Public Shared Function [AddEditButtonName](ParamArray args As Object()) As String
            Return NameOf([AddEditButtonName])
        End Function
        Public Shared Function [AddEditButtonText](ParamArray args As Object()) As String
            Return NameOf([AddEditButtonText])
        End Function
        Public Shared Function [AddItemsLogMethod](ParamArray args As Object()) As String
            Return NameOf([AddItemsLogMethod])
        End Function
        Public Shared Function [AdvancedPropertyItem1](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem1])
        End Function
        Public Shared Function [AdvancedPropertyItem10](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem10])
        End Function
        Public Shared Function [AdvancedPropertyItem11](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem11])
        End Function
        Public Shared Function [AdvancedPropertyItem12](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem12])
        End Function
        Public Shared Function [AdvancedPropertyItem13](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem13])
        End Function
        Public Shared Function [AdvancedPropertyItem14](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem14])
        End Function
        Public Shared Function [AdvancedPropertyItem15](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem15])
        End Function
        Public Shared Function [AdvancedPropertyItem16](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem16])
        End Function
        Public Shared Function [AdvancedPropertyItem17](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem17])
        End Function
        Public Shared Function [AdvancedPropertyItem18](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem18])
        End Function
        Public Shared Function [AdvancedPropertyItem19](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem19])
        End Function
        Public Shared Function [AdvancedPropertyItem2](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem2])
        End Function
        Public Shared Function [AdvancedPropertyItem20](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem20])
        End Function
        Public Shared Function [AdvancedPropertyItem21](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem21])
        End Function
        Public Shared Function [AdvancedPropertyItem22](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem22])
        End Function
        Public Shared Function [AdvancedPropertyItem23](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem23])
        End Function
        Public Shared Function [AdvancedPropertyItem24](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem24])
        End Function
        Public Shared Function [AdvancedPropertyItem25](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem25])
        End Function
        Public Shared Function [AdvancedPropertyItem3](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem3])
        End Function
        Public Shared Function [AdvancedPropertyItem4](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem4])
        End Function
        Public Shared Function [AdvancedPropertyItem5](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem5])
        End Function
        Public Shared Function [AdvancedPropertyItem6](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem6])
        End Function
        Public Shared Function [AdvancedPropertyItem7](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem7])
        End Function
        Public Shared Function [AdvancedPropertyItem8](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem8])
        End Function
        Public Shared Function [AdvancedPropertyItem9](ParamArray args As Object()) As String
            Return NameOf([AdvancedPropertyItem9])
        End Function
        Public Shared Function [AlreadyRunning](ParamArray args As Object()) As String
            Return NameOf([AlreadyRunning])
        End Function
        Public Shared Function [AlternateAccountPrefix](ParamArray args As Object()) As String
            Return NameOf([AlternateAccountPrefix])
        End Function
        Public Shared Function [AlternateAccountSuffix](ParamArray args As Object()) As String
            Return NameOf([AlternateAccountSuffix])
        End Function
        Public Shared Function [AlternateColumnOptionText](ParamArray args As Object()) As String
            Return NameOf([AlternateColumnOptionText])
        End Function
        Public Shared Function [AnUnknownErrorOccurredWhileDeletingTheUserProfile](ParamArray args As Object()) As String
            Return NameOf([AnUnknownErrorOccurredWhileDeletingTheUserProfile])
        End Function
        Public Shared Function [AppendPermissionsText](ParamArray args As Object()) As String
            Return NameOf([AppendPermissionsText])
        End Function
        Public Shared Function [ApplicationName](ParamArray args As Object()) As String
            Return NameOf([ApplicationName])
        End Function
        Public Shared Function [ApplySharePermissionsText](ParamArray args As Object()) As String
            Return NameOf([ApplySharePermissionsText])
        End Function
        Public Shared Function [ApprovalStatusDisplayText](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusDisplayText])
        End Function
        Public Shared Function [ApprovalStatusErrorText](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusErrorText])
        End Function
        Public Shared Function [ApprovalStatusKeyText](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusKeyText])
        End Function
        Public Shared Function [ApprovalStatusProperty](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusProperty])
        End Function
        Public Shared Function [ApprovalStatusReplacement](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusReplacement])
        End Function
        Public Shared Function [ApprovalStatusToken](ParamArray args As Object()) As String
            Return NameOf([ApprovalStatusToken])
        End Function
        Public Shared Function [ApprovalWorkflow](ParamArray args As Object()) As String
            Return NameOf([ApprovalWorkflow])
        End Function
        Public Shared Function [ApproverCommentProperty](ParamArray args As Object()) As String
            Return NameOf([ApproverCommentProperty])
        End Function
        Public Shared Function [ArchiveText](ParamArray args As Object()) As String
            Return NameOf([ArchiveText])
        End Function
        Public Shared Function [AreYouSureToEndTask](ParamArray args As Object()) As String
            Return NameOf([AreYouSureToEndTask])
        End Function
        Public Shared Function [AreYouSureYouWantToRemoveTheSelectedUserProfiles](ParamArray args As Object()) As String
            Return NameOf([AreYouSureYouWantToRemoveTheSelectedUserProfiles])
        End Function
        Public Shared Function [AssignDirectlyText](ParamArray args As Object()) As String
            Return NameOf([AssignDirectlyText])
        End Function
        Public Shared Function [AssignToGroupText](ParamArray args As Object()) As String
            Return NameOf([AssignToGroupText])
        End Function
        Public Shared Function [AssignmentLabel](ParamArray args As Object()) As String
            Return NameOf([AssignmentLabel])
        End Function
        Public Shared Function [AtLabel](ParamArray args As Object()) As String
            Return NameOf([AtLabel])
        End Function
        Public Shared Function [AuthenticationComboBoxName](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBoxName])
        End Function
        Public Shared Function [AuthenticationComboBox_Items_Item0](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBox_Items_Item0])
        End Function
        Public Shared Function [AuthenticationComboBox_Items_Item1](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBox_Items_Item1])
        End Function
        Public Shared Function [AuthenticationComboBox_Items_Item2](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBox_Items_Item2])
        End Function
        Public Shared Function [AuthenticationComboBox_Items_Item3](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBox_Items_Item3])
        End Function
        Public Shared Function [AuthenticationComboBox_Name](ParamArray args As Object()) As String
            Return NameOf([AuthenticationComboBox_Name])
        End Function
        Public Shared Function [AuthenticationLabelText](ParamArray args As Object()) As String
            Return NameOf([AuthenticationLabelText])
        End Function
        Public Shared Function [BackSlash](ParamArray args As Object()) As String
            Return NameOf([BackSlash])
        End Function
        Public Shared Function [BannerLabelName](ParamArray args As Object()) As String
            Return NameOf([BannerLabelName])
        End Function
        Public Shared Function [BannerLabelText](ParamArray args As Object()) As String
            Return NameOf([BannerLabelText])
        End Function
        Public Shared Function [BannerPanelName](ParamArray args As Object()) As String
            Return NameOf([BannerPanelName])
        End Function
        Public Shared Function [BlankCell](ParamArray args As Object()) As String
            Return NameOf([BlankCell])
        End Function
        Public Shared Function [BlankPageUrl](ParamArray args As Object()) As String
            Return NameOf([BlankPageUrl])
        End Function
        Public Shared Function [Browse](ParamArray args As Object()) As String
            Return NameOf([Browse])
        End Function
        Public Shared Function [BrowseButtonText](ParamArray args As Object()) As String
            Return NameOf([BrowseButtonText])
        End Function
        Public Shared Function [BrowseLocation](ParamArray args As Object()) As String
            Return NameOf([BrowseLocation])
        End Function
        Public Shared Function [BrowseMetadatabutton](ParamArray args As Object()) As String
            Return NameOf([BrowseMetadatabutton])
        End Function
        Public Shared Function [BrowseSharePointButton](ParamArray args As Object()) As String
            Return NameOf([BrowseSharePointButton])
        End Function
        Public Shared Function [COLUMN_APPLICATION_NAME](ParamArray args As Object()) As String
            Return NameOf([COLUMN_APPLICATION_NAME])
        End Function
        Public Shared Function [COLUMN_DETAILS](ParamArray args As Object()) As String
            Return NameOf([COLUMN_DETAILS])
        End Function
        Public Shared Function [COLUMN_DOMAIN](ParamArray args As Object()) As String
            Return NameOf([COLUMN_DOMAIN])
        End Function
        Public Shared Function [COLUMN_DOMAIN_CAPTION](ParamArray args As Object()) As String
            Return NameOf([COLUMN_DOMAIN_CAPTION])
        End Function
        Public Shared Function [COLUMN_KEY](ParamArray args As Object()) As String
            Return NameOf([COLUMN_KEY])
        End Function
        Public Shared Function [COLUMN_NAME](ParamArray args As Object()) As String
            Return NameOf([COLUMN_NAME])
        End Function
        Public Shared Function [COLUMN_PRIMARY_NAME](ParamArray args As Object()) As String
            Return NameOf([COLUMN_PRIMARY_NAME])
        End Function
        Public Shared Function [COLUMN_SECONDARY_NAME](ParamArray args As Object()) As String
            Return NameOf([COLUMN_SECONDARY_NAME])
        End Function
        Public Shared Function [COLUMN_TIME_STAMP](ParamArray args As Object()) As String
            Return NameOf([COLUMN_TIME_STAMP])
        End Function
        Public Shared Function [COLUMN_URL](ParamArray args As Object()) As String
            Return NameOf([COLUMN_URL])
        End Function
        Public Shared Function [COLUMN_USERNAME](ParamArray args As Object()) As String
            Return NameOf([COLUMN_USERNAME])
        End Function
        Public Shared Function [CONNECTION_STRING](ParamArray args As Object()) As String
            Return NameOf([CONNECTION_STRING])
        End Function
        Public Shared Function [CTIDText](ParamArray args As Object()) As String
            Return NameOf([CTIDText])
        End Function
        Public Shared Function [CancelButtonName](ParamArray args As Object()) As String
            Return NameOf([CancelButtonName])
        End Function
        Public Shared Function [CancelButtonText](ParamArray args As Object()) As String
            Return NameOf([CancelButtonText])
        End Function
        Public Shared Function [CancelButton_Name](ParamArray args As Object()) As String
            Return NameOf([CancelButton_Name])
        End Function
        Public Shared Function [CancelButton_Text](ParamArray args As Object()) As String
            Return NameOf([CancelButton_Text])
        End Function
        Public Shared Function [CancelText](ParamArray args As Object()) As String
            Return NameOf([CancelText])
        End Function
        Public Shared Function [CboGroupName](ParamArray args As Object()) As String
            Return NameOf([CboGroupName])
        End Function
        Public Shared Function [CellEnd](ParamArray args As Object()) As String
            Return NameOf([CellEnd])
        End Function
        Public Shared Function [CellStart](ParamArray args As Object()) As String
            Return NameOf([CellStart])
        End Function
        Public Shared Function [CharacterColumnName](ParamArray args As Object()) As String
            Return NameOf([CharacterColumnName])
        End Function
        Public Shared Function [CharacterGroupName](ParamArray args As Object()) As String
            Return NameOf([CharacterGroupName])
        End Function
        Public Shared Function [CharacterMappings](ParamArray args As Object()) As String
            Return NameOf([CharacterMappings])
        End Function
        Public Shared Function [CheckInCommentErrorText](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentErrorText])
        End Function
        Public Shared Function [CheckInCommentLabel](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentLabel])
        End Function
        Public Shared Function [CheckInCommentProperty](ParamArray args As Object()) As String
            Return NameOf([CheckInCommentProperty])
        End Function
        Public Shared Function [CheckInText](ParamArray args As Object()) As String
            Return NameOf([CheckInText])
        End Function
        Public Shared Function [CheckedOutFilesLabel](ParamArray args As Object()) As String
            Return NameOf([CheckedOutFilesLabel])
        End Function
        Public Shared Function [ClassName](ParamArray args As Object()) As String
            Return NameOf([ClassName])
        End Function
        Public Shared Function [Close](ParamArray args As Object()) As String
            Return NameOf([Close])
        End Function
        Public Shared Function [CloseButton](ParamArray args As Object()) As String
            Return NameOf([CloseButton])
        End Function
        Public Shared Function [CloseButtonName](ParamArray args As Object()) As String
            Return NameOf([CloseButtonName])
        End Function
        Public Shared Function [CloseText](ParamArray args As Object()) As String
            Return NameOf([CloseText])
        End Function
        Public Shared Function [CloudAccountText](ParamArray args As Object()) As String
            Return NameOf([CloudAccountText])
        End Function
        Public Shared Function [CmdBrowseName](ParamArray args As Object()) As String
            Return NameOf([CmdBrowseName])
        End Function
        Public Shared Function [CmdBrowseText](ParamArray args As Object()) As String
            Return NameOf([CmdBrowseText])
        End Function
        Public Shared Function [CmdCancelName](ParamArray args As Object()) As String
            Return NameOf([CmdCancelName])
        End Function
        Public Shared Function [CmdCancelText](ParamArray args As Object()) As String
            Return NameOf([CmdCancelText])
        End Function
        Public Shared Function [CmdOKName](ParamArray args As Object()) As String
            Return NameOf([CmdOKName])
        End Function
        Public Shared Function [CmdOKText](ParamArray args As Object()) As String
            Return NameOf([CmdOKText])
        End Function
        Public Shared Function [CollectionObjectsLogName](ParamArray args As Object()) As String
            Return NameOf([CollectionObjectsLogName])
        End Function
        Public Shared Function [Column1Name](ParamArray args As Object()) As String
            Return NameOf([Column1Name])
        End Function
        Public Shared Function [Column2Name](ParamArray args As Object()) As String
            Return NameOf([Column2Name])
        End Function
        Public Shared Function [ColumnClearException](ParamArray args As Object()) As String
            Return NameOf([ColumnClearException])
        End Function
        Public Shared Function [ColumnHeader1_Text](ParamArray args As Object()) As String
            Return NameOf([ColumnHeader1_Text])
        End Function
        Public Shared Function [ColumnHeader2_Text](ParamArray args As Object()) As String
            Return NameOf([ColumnHeader2_Text])
        End Function
        Public Shared Function [ColumnHeader3_Text](ParamArray args As Object()) As String
            Return NameOf([ColumnHeader3_Text])
        End Function
        Public Shared Function [ColumnHeaderText](ParamArray args As Object()) As String
            Return NameOf([ColumnHeaderText])
        End Function
        Public Shared Function [ColumnLoadingException](ParamArray args As Object()) As String
            Return NameOf([ColumnLoadingException])
        End Function
        Public Shared Function [ColumnManager](ParamArray args As Object()) As String
            Return NameOf([ColumnManager])
        End Function
        Public Shared Function [ColumnManagerLabel](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerLabel])
        End Function
        Public Shared Function [ColumnManagerLogSource](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerLogSource])
        End Function
        Public Shared Function [ColumnManagerName](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerName])
        End Function
        Public Shared Function [ColumnManagerProcessName](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerProcessName])
        End Function
        Public Shared Function [ColumnManagerProcessName2](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerProcessName2])
        End Function
        Public Shared Function [ColumnManagerText](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerText])
        End Function
        Public Shared Function [ColumnManagerTitle](ParamArray args As Object()) As String
            Return NameOf([ColumnManagerTitle])
        End Function
        Public Shared Function [ColumnMappingLabel](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingLabel])
        End Function
        Public Shared Function [ColumnMappingPageName](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingPageName])
        End Function
        Public Shared Function [ColumnMappingPageTitle](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingPageTitle])
        End Function
        Public Shared Function [ColumnMappingTemplates](ParamArray args As Object()) As String
            Return NameOf([ColumnMappingTemplates])
        End Function
        Public Shared Function [ColumnOptionText](ParamArray args As Object()) As String
            Return NameOf([ColumnOptionText])
        End Function
        Public Shared Function [ColumnsListBox1Name](ParamArray args As Object()) As String
            Return NameOf([ColumnsListBox1Name])
        End Function
        Public Shared Function [ColumnsListBox2Name](ParamArray args As Object()) As String
            Return NameOf([ColumnsListBox2Name])
        End Function
        Public Shared Function [ColumnsTitle](ParamArray args As Object()) As String
            Return NameOf([ColumnsTitle])
        End Function
        Public Shared Function [CombiningSourceDomains](ParamArray args As Object()) As String
            Return NameOf([CombiningSourceDomains])
        End Function
        Public Shared Function [CommaString](ParamArray args As Object()) As String
            Return NameOf([CommaString])
        End Function
        Public Shared Function [CommandGroupName](ParamArray args As Object()) As String
            Return NameOf([CommandGroupName])
        End Function
        Public Shared Function [CommentReplaceText](ParamArray args As Object()) As String
            Return NameOf([CommentReplaceText])
        End Function
        Public Shared Function [CommentReplaceText2](ParamArray args As Object()) As String
            Return NameOf([CommentReplaceText2])
        End Function
        Public Shared Function [CommentSearchText](ParamArray args As Object()) As String
            Return NameOf([CommentSearchText])
        End Function
        Public Shared Function [CommentSearchText2](ParamArray args As Object()) As String
            Return NameOf([CommentSearchText2])
        End Function
        Public Shared Function [CommonProcessCompleted](ParamArray args As Object()) As String
            Return NameOf([CommonProcessCompleted])
        End Function
        Public Shared Function [CompactCreatedUpdatedLabel](ParamArray args As Object()) As String
            Return NameOf([CompactCreatedUpdatedLabel])
        End Function
        Public Shared Function [CompactRowSuffix](ParamArray args As Object()) As String
            Return NameOf([CompactRowSuffix])
        End Function
        Public Shared Function [CompactTaskType](ParamArray args As Object()) As String
            Return NameOf([CompactTaskType])
        End Function
        Public Shared Function [CompactWithCASuffix](ParamArray args As Object()) As String
            Return NameOf([CompactWithCASuffix])
        End Function
        Public Shared Function [CompletedWithErrors](ParamArray args As Object()) As String
            Return NameOf([CompletedWithErrors])
        End Function
        Public Shared Function [ComputerSchemaName](ParamArray args As Object()) As String
            Return NameOf([ComputerSchemaName])
        End Function
        Public Shared Function [Configure](ParamArray args As Object()) As String
            Return NameOf([Configure])
        End Function
        Public Shared Function [Confirm](ParamArray args As Object()) As String
            Return NameOf([Confirm])
        End Function
        Public Shared Function [ConnectingStatus](ParamArray args As Object()) As String
            Return NameOf([ConnectingStatus])
        End Function
        Public Shared Function [ContentApprovalNote](ParamArray args As Object()) As String
            Return NameOf([ContentApprovalNote])
        End Function
        Public Shared Function [ContentTypeErrorText](ParamArray args As Object()) As String
            Return NameOf([ContentTypeErrorText])
        End Function
        Public Shared Function [ContentTypeProperty](ParamArray args As Object()) As String
            Return NameOf([ContentTypeProperty])
        End Function
        Public Shared Function [ContentTypeText](ParamArray args As Object()) As String
            Return NameOf([ContentTypeText])
        End Function
        Public Shared Function [ContextMenuStrip1](ParamArray args As Object()) As String
            Return NameOf([ContextMenuStrip1])
        End Function
        Public Shared Function [ContinueOnErrorNo](ParamArray args As Object()) As String
            Return NameOf([ContinueOnErrorNo])
        End Function
        Public Shared Function [ContinueOnErrorYes](ParamArray args As Object()) As String
            Return NameOf([ContinueOnErrorYes])
        End Function
        Public Shared Function [CopyButtonName](ParamArray args As Object()) As String
            Return NameOf([CopyButtonName])
        End Function
        Public Shared Function [CopyNodeLogDetail](ParamArray args As Object()) As String
            Return NameOf([CopyNodeLogDetail])
        End Function
        Public Shared Function [CopyNodeLogMethod](ParamArray args As Object()) As String
            Return NameOf([CopyNodeLogMethod])
        End Function
        Public Shared Function [CopyTaskMethod](ParamArray args As Object()) As String
            Return NameOf([CopyTaskMethod])
        End Function
        Public Shared Function [CopyText](ParamArray args As Object()) As String
            Return NameOf([CopyText])
        End Function
        Public Shared Function [CountFormat](ParamArray args As Object()) As String
            Return NameOf([CountFormat])
        End Function
        Public Shared Function [CountSeparator](ParamArray args As Object()) As String
            Return NameOf([CountSeparator])
        End Function
        Public Shared Function [CreateActivity](ParamArray args As Object()) As String
            Return NameOf([CreateActivity])
        End Function
        Public Shared Function [CreateReportLogMethod](ParamArray args As Object()) As String
            Return NameOf([CreateReportLogMethod])
        End Function
        Public Shared Function [CreatedByLabel](ParamArray args As Object()) As String
            Return NameOf([CreatedByLabel])
        End Function
        Public Shared Function [CreatedByProperty](ParamArray args As Object()) As String
            Return NameOf([CreatedByProperty])
        End Function
        Public Shared Function [CreatedDateLabel](ParamArray args As Object()) As String
            Return NameOf([CreatedDateLabel])
        End Function
        Public Shared Function [CreatedDateProperty](ParamArray args As Object()) As String
            Return NameOf([CreatedDateProperty])
        End Function
        Public Shared Function [CreatedItemsAttribute](ParamArray args As Object()) As String
            Return NameOf([CreatedItemsAttribute])
        End Function
        Public Shared Function [CreatedUpdatedLabel](ParamArray args As Object()) As String
            Return NameOf([CreatedUpdatedLabel])
        End Function
        Public Shared Function [CurrentMarkerAltText](ParamArray args As Object()) As String
            Return NameOf([CurrentMarkerAltText])
        End Function
        Public Shared Function [CurrentMarkerText](ParamArray args As Object()) As String
            Return NameOf([CurrentMarkerText])
        End Function
        Public Shared Function [CurrentOptionText](ParamArray args As Object()) As String
            Return NameOf([CurrentOptionText])
        End Function
        Public Shared Function [CurrentTemplateName](ParamArray args As Object()) As String
            Return NameOf([CurrentTemplateName])
        End Function
        Public Shared Function [CurrentUserText](ParamArray args As Object()) As String
            Return NameOf([CurrentUserText])
        End Function
        Public Shared Function [CurrentValue](ParamArray args As Object()) As String
            Return NameOf([CurrentValue])
        End Function
        Public Shared Function [CurrentValueText](ParamArray args As Object()) As String
            Return NameOf([CurrentValueText])
        End Function
        Public Shared Function [CurrentWindowsPassword](ParamArray args As Object()) As String
            Return NameOf([CurrentWindowsPassword])
        End Function
        Public Shared Function [CustomApprovalText](ParamArray args As Object()) As String
            Return NameOf([CustomApprovalText])
        End Function
        Public Shared Function [CustomColumnPrefix](ParamArray args As Object()) As String
            Return NameOf([CustomColumnPrefix])
        End Function
        Public Shared Function [CustomColumnText](ParamArray args As Object()) As String
            Return NameOf([CustomColumnText])
        End Function
        Public Shared Function [CustomContentTypeText](ParamArray args As Object()) As String
            Return NameOf([CustomContentTypeText])
        End Function
        Public Shared Function [CustomListPrefix](ParamArray args As Object()) As String
            Return NameOf([CustomListPrefix])
        End Function
        Public Shared Function [CustomListSeparator](ParamArray args As Object()) As String
            Return NameOf([CustomListSeparator])
        End Function
        Public Shared Function [CustomModifierColumnPrefix](ParamArray args As Object()) As String
            Return NameOf([CustomModifierColumnPrefix])
        End Function
        Public Shared Function [CustomPropertyLogTitle](ParamArray args As Object()) As String
            Return NameOf([CustomPropertyLogTitle])
        End Function
        Public Shared Function [CustomPropertyPlaceholder](ParamArray args As Object()) As String
            Return NameOf([CustomPropertyPlaceholder])
        End Function
        Public Shared Function [DataExtractorCaption](ParamArray args As Object()) As String
            Return NameOf([DataExtractorCaption])
        End Function
        Public Shared Function [DateDefaultText](ParamArray args As Object()) As String
            Return NameOf([DateDefaultText])
        End Function
        Public Shared Function [DateMacroTemplate](ParamArray args As Object()) As String
            Return NameOf([DateMacroTemplate])
        End Function
        Public Shared Function [DateMacroTitle](ParamArray args As Object()) As String
            Return NameOf([DateMacroTitle])
        End Function
        Public Shared Function [DateOption1](ParamArray args As Object()) As String
            Return NameOf([DateOption1])
        End Function
        Public Shared Function [DateOption2](ParamArray args As Object()) As String
            Return NameOf([DateOption2])
        End Function
        Public Shared Function [DateOption3](ParamArray args As Object()) As String
            Return NameOf([DateOption3])
        End Function
        Public Shared Function [DateOption4](ParamArray args As Object()) As String
            Return NameOf([DateOption4])
        End Function
        Public Shared Function [DateOption5](ParamArray args As Object()) As String
            Return NameOf([DateOption5])
        End Function
        Public Shared Function [DateTimeFormat](ParamArray args As Object()) As String
            Return NameOf([DateTimeFormat])
        End Function
        Public Shared Function [DatesTitle](ParamArray args As Object()) As String
            Return NameOf([DatesTitle])
        End Function
        Public Shared Function [DefaultContentTypeText](ParamArray args As Object()) As String
            Return NameOf([DefaultContentTypeText])
        End Function
        Public Shared Function [DefaultFolderHandlingText](ParamArray args As Object()) As String
            Return NameOf([DefaultFolderHandlingText])
        End Function
        Public Shared Function [DefaultFontName](ParamArray args As Object()) As String
            Return NameOf([DefaultFontName])
        End Function
        Public Shared Function [DefaultMappingLogTitle](ParamArray args As Object()) As String
            Return NameOf([DefaultMappingLogTitle])
        End Function
        Public Shared Function [DefaultNodeName](ParamArray args As Object()) As String
            Return NameOf([DefaultNodeName])
        End Function
        Public Shared Function [DefaultPasswordTag](ParamArray args As Object()) As String
            Return NameOf([DefaultPasswordTag])
        End Function
        Public Shared Function [DefaultSettingsFileName](ParamArray args As Object()) As String
            Return NameOf([DefaultSettingsFileName])
        End Function
        Public Shared Function [DefaultSettingsFileSuffix](ParamArray args As Object()) As String
            Return NameOf([DefaultSettingsFileSuffix])
        End Function
        Public Shared Function [DefaultText](ParamArray args As Object()) As String
            Return NameOf([DefaultText])
        End Function
        Public Shared Function [DefaultValueFormat](ParamArray args As Object()) As String
            Return NameOf([DefaultValueFormat])
        End Function
        Public Shared Function [DefaultValuePrefix](ParamArray args As Object()) As String
            Return NameOf([DefaultValuePrefix])
        End Function
        Public Shared Function [DeferredLinkPrefix](ParamArray args As Object()) As String
            Return NameOf([DeferredLinkPrefix])
        End Function
        Public Shared Function [DeferredLinkSuffix](ParamArray args As Object()) As String
            Return NameOf([DeferredLinkSuffix])
        End Function
        Public Shared Function [DeleteExistingCheckBoxName](ParamArray args As Object()) As String
            Return NameOf([DeleteExistingCheckBoxName])
        End Function
        Public Shared Function [DeleteExistingCheckBoxText](ParamArray args As Object()) As String
            Return NameOf([DeleteExistingCheckBoxText])
        End Function
        Public Shared Function [DeleteSourceText](ParamArray args As Object()) As String
            Return NameOf([DeleteSourceText])
        End Function
        Public Shared Function [DeletingProfilesStatus](ParamArray args As Object()) As String
            Return NameOf([DeletingProfilesStatus])
        End Function
        Public Shared Function [DescriptionDialogName](ParamArray args As Object()) As String
            Return NameOf([DescriptionDialogName])
        End Function
        Public Shared Function [DescriptionFormName](ParamArray args As Object()) As String
            Return NameOf([DescriptionFormName])
        End Function
        Public Shared Function [DescriptionLabelName](ParamArray args As Object()) As String
            Return NameOf([DescriptionLabelName])
        End Function
        Public Shared Function [DescriptionLabelTextKey](ParamArray args As Object()) As String
            Return NameOf([DescriptionLabelTextKey])
        End Function
        Public Shared Function [DestinationApprovalStatus](ParamArray args As Object()) As String
            Return NameOf([DestinationApprovalStatus])
        End Function
        Public Shared Function [DestinationBannerText](ParamArray args As Object()) As String
            Return NameOf([DestinationBannerText])
        End Function
        Public Shared Function [DestinationColumnCaption](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnCaption])
        End Function
        Public Shared Function [DestinationColumnHeader](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnHeader])
        End Function
        Public Shared Function [DestinationColumnMissingMessage](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnMissingMessage])
        End Function
        Public Shared Function [DestinationColumnName](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnName])
        End Function
        Public Shared Function [DestinationColumnProperty](ParamArray args As Object()) As String
            Return NameOf([DestinationColumnProperty])
        End Function
        Public Shared Function [DestinationCount1Attribute](ParamArray args As Object()) As String
            Return NameOf([DestinationCount1Attribute])
        End Function
        Public Shared Function [DestinationCount2Attribute](ParamArray args As Object()) As String
            Return NameOf([DestinationCount2Attribute])
        End Function
        Public Shared Function [DestinationCountLabel](ParamArray args As Object()) As String
            Return NameOf([DestinationCountLabel])
        End Function
        Public Shared Function [DestinationDate](ParamArray args As Object()) As String
            Return NameOf([DestinationDate])
        End Function
        Public Shared Function [DestinationDateTime](ParamArray args As Object()) As String
            Return NameOf([DestinationDateTime])
        End Function
        Public Shared Function [DestinationDateTime2](ParamArray args As Object()) As String
            Return NameOf([DestinationDateTime2])
        End Function
        Public Shared Function [DestinationDateTime3](ParamArray args As Object()) As String
            Return NameOf([DestinationDateTime3])
        End Function
        Public Shared Function [DestinationExistsMessage](ParamArray args As Object()) As String
            Return NameOf([DestinationExistsMessage])
        End Function
        Public Shared Function [DestinationExistsPrefix](ParamArray args As Object()) As String
            Return NameOf([DestinationExistsPrefix])
        End Function
        Public Shared Function [DestinationExistsSuffix](ParamArray args As Object()) As String
            Return NameOf([DestinationExistsSuffix])
        End Function
        Public Shared Function [DestinationFileApproval](ParamArray args As Object()) As String
            Return NameOf([DestinationFileApproval])
        End Function
        Public Shared Function [DestinationFolderApproval](ParamArray args As Object()) As String
            Return NameOf([DestinationFolderApproval])
        End Function
        Public Shared Function [DestinationFormName](ParamArray args As Object()) As String
            Return NameOf([DestinationFormName])
        End Function
        Public Shared Function [DestinationFormattedContent](ParamArray args As Object()) As String
            Return NameOf([DestinationFormattedContent])
        End Function
        Public Shared Function [DestinationGroupLabelText](ParamArray args As Object()) As String
            Return NameOf([DestinationGroupLabelText])
        End Function
        Public Shared Function [DestinationInputName](ParamArray args As Object()) As String
            Return NameOf([DestinationInputName])
        End Function
        Public Shared Function [DestinationInputTitle](ParamArray args As Object()) As String
            Return NameOf([DestinationInputTitle])
        End Function
        Public Shared Function [DestinationMissingMessage](ParamArray args As Object()) As String
            Return NameOf([DestinationMissingMessage])
        End Function
        Public Shared Function [DestinationMultiLine](ParamArray args As Object()) As String
            Return NameOf([DestinationMultiLine])
        End Function
        Public Shared Function [DestinationNameLabelText](ParamArray args As Object()) As String
            Return NameOf([DestinationNameLabelText])
        End Function
        Public Shared Function [DestinationNameTooLongMessage](ParamArray args As Object()) As String
            Return NameOf([DestinationNameTooLongMessage])
        End Function
        Public Shared Function [DestinationNotes](ParamArray args As Object()) As String
            Return NameOf([DestinationNotes])
        End Function
        Public Shared Function [DestinationNumber](ParamArray args As Object()) As String
            Return NameOf([DestinationNumber])
        End Function
        Public Shared Function [DestinationOther](ParamArray args As Object()) As String
            Return NameOf([DestinationOther])
        End Function
        Public Shared Function [DestinationSingleLine](ParamArray args As Object()) As String
            Return NameOf([DestinationSingleLine])
        End Function
        Public Shared Function [DestinationSizeAttribute](ParamArray args As Object()) As String
            Return NameOf([DestinationSizeAttribute])
        End Function
        Public Shared Function [DestinationSizeLabel](ParamArray args As Object()) As String
            Return NameOf([DestinationSizeLabel])
        End Function
        Public Shared Function [DestinationSizeOnlyLabel](ParamArray args As Object()) As String
            Return NameOf([DestinationSizeOnlyLabel])
        End Function
        Public Shared Function [DestinationSuffix](ParamArray args As Object()) As String
            Return NameOf([DestinationSuffix])
        End Function
        Public Shared Function [DestinationTextField3](ParamArray args As Object()) As String
            Return NameOf([DestinationTextField3])
        End Function
        Public Shared Function [DestinationTextField4](ParamArray args As Object()) As String
            Return NameOf([DestinationTextField4])
        End Function
        Public Shared Function [DestinationYesNo](ParamArray args As Object()) As String
            Return NameOf([DestinationYesNo])
        End Function
        Public Shared Function [DetailEndLine](ParamArray args As Object()) As String
            Return NameOf([DetailEndLine])
        End Function
        Public Shared Function [DetailPanelName](ParamArray args As Object()) As String
            Return NameOf([DetailPanelName])
        End Function
        Public Shared Function [DetailStartLine](ParamArray args As Object()) As String
            Return NameOf([DetailStartLine])
        End Function
        Public Shared Function [DetailTextPrefix](ParamArray args As Object()) As String
            Return NameOf([DetailTextPrefix])
        End Function
        Public Shared Function [DetailTextSuffix](ParamArray args As Object()) As String
            Return NameOf([DetailTextSuffix])
        End Function
        Public Shared Function [DetailsEnd](ParamArray args As Object()) As String
            Return NameOf([DetailsEnd])
        End Function
        Public Shared Function [DetailsStart](ParamArray args As Object()) As String
            Return NameOf([DetailsStart])
        End Function
        Public Shared Function [DialogLoadLogTitle](ParamArray args As Object()) As String
            Return NameOf([DialogLoadLogTitle])
        End Function
        Public Shared Function [DisabledText](ParamArray args As Object()) As String
            Return NameOf([DisabledText])
        End Function
        Public Shared Function [DiscardCheckOutText](ParamArray args As Object()) As String
            Return NameOf([DiscardCheckOutText])
        End Function
        Public Shared Function [DocumentEndLine](ParamArray args As Object()) As String
            Return NameOf([DocumentEndLine])
        End Function
        Public Shared Function [DocumentSetsText](ParamArray args As Object()) As String
            Return NameOf([DocumentSetsText])
        End Function
        Public Shared Function [DocumentStatusLabel](ParamArray args As Object()) As String
            Return NameOf([DocumentStatusLabel])
        End Function
        Public Shared Function [DomainComputerNamesLoaded](ParamArray args As Object()) As String
            Return NameOf([DomainComputerNamesLoaded])
        End Function
        Public Shared Function [DomainFolder](ParamArray args As Object()) As String
            Return NameOf([DomainFolder])
        End Function
        Public Shared Function [DomainGridHeader1](ParamArray args As Object()) As String
            Return NameOf([DomainGridHeader1])
        End Function
        Public Shared Function [DomainGridHeader2](ParamArray args As Object()) As String
            Return NameOf([DomainGridHeader2])
        End Function
        Public Shared Function [DomainGroupName](ParamArray args As Object()) As String
            Return NameOf([DomainGroupName])
        End Function
        Public Shared Function [DomainMappingLabel](ParamArray args As Object()) As String
            Return NameOf([DomainMappingLabel])
        End Function
        Public Shared Function [DomainMappingPrefix](ParamArray args As Object()) As String
            Return NameOf([DomainMappingPrefix])
        End Function
        Public Shared Function [DomainMappingTitlePrefix](ParamArray args As Object()) As String
            Return NameOf([DomainMappingTitlePrefix])
        End Function
        Public Shared Function [DomainNameSeparator](ParamArray args As Object()) As String
            Return NameOf([DomainNameSeparator])
        End Function
        Public Shared Function [DomainPanel](ParamArray args As Object()) As String
            Return NameOf([DomainPanel])
        End Function
        Public Shared Function [DomainUpdate](ParamArray args As Object()) As String
            Return NameOf([DomainUpdate])
        End Function
        Public Shared Function [DuplicateOptionsFormName](ParamArray args As Object()) As String
            Return NameOf([DuplicateOptionsFormName])
        End Function
        Public Shared Function [DuplicateOptionsFormText](ParamArray args As Object()) As String
            Return NameOf([DuplicateOptionsFormText])
        End Function
        Public Shared Function [DuplicationGroupBoxName](ParamArray args As Object()) As String
            Return NameOf([DuplicationGroupBoxName])
        End Function
        Public Shared Function [DuplicationPanelName](ParamArray args As Object()) As String
            Return NameOf([DuplicationPanelName])
        End Function
        Public Shared Function [EMPTY_STRING](ParamArray args As Object()) As String
            Return NameOf([EMPTY_STRING])
        End Function
        Public Shared Function [EmptyDestinationNameMessage](ParamArray args As Object()) As String
            Return NameOf([EmptyDestinationNameMessage])
        End Function
        Public Shared Function [EmptyValueText](ParamArray args As Object()) As String
            Return NameOf([EmptyValueText])
        End Function
        Public Shared Function [EnabledText](ParamArray args As Object()) As String
            Return NameOf([EnabledText])
        End Function
        Public Shared Function [Error](ParamArray args As Object()) As String
            Return NameOf([Error])
        End Function
        Public Shared Function [ErrorCaption](ParamArray args As Object()) As String
            Return NameOf([ErrorCaption])
        End Function
        Public Shared Function [ErrorCode](ParamArray args As Object()) As String
            Return NameOf([ErrorCode])
        End Function
        Public Shared Function [ErrorCodeText](ParamArray args As Object()) As String
            Return NameOf([ErrorCodeText])
        End Function
        Public Shared Function [ErrorLogFormat](ParamArray args As Object()) As String
            Return NameOf([ErrorLogFormat])
        End Function
        Public Shared Function [ErrorLogSource](ParamArray args As Object()) As String
            Return NameOf([ErrorLogSource])
        End Function
        Public Shared Function [ErrorMsgTitle](ParamArray args As Object()) As String
            Return NameOf([ErrorMsgTitle])
        End Function
        Public Shared Function [ErrorPermissionMapTitle](ParamArray args As Object()) As String
            Return NameOf([ErrorPermissionMapTitle])
        End Function
        Public Shared Function [ErrorPrefix](ParamArray args As Object()) As String
            Return NameOf([ErrorPrefix])
        End Function
        Public Shared Function [ErrorSuffix](ParamArray args As Object()) As String
            Return NameOf([ErrorSuffix])
        End Function
        Public Shared Function [ErrorTitle](ParamArray args As Object()) As String
            Return NameOf([ErrorTitle])
        End Function
        Public Shared Function [EveryTimeText](ParamArray args As Object()) As String
            Return NameOf([EveryTimeText])
        End Function
        Public Shared Function [ExcelExtension](ParamArray args As Object()) As String
            Return NameOf([ExcelExtension])
        End Function
        Public Shared Function [ExcelOpenXmlExtension](ParamArray args As Object()) As String
            Return NameOf([ExcelOpenXmlExtension])
        End Function
        Public Shared Function [ExistingFilesLabel](ParamArray args As Object()) As String
            Return NameOf([ExistingFilesLabel])
        End Function
        Public Shared Function [ExistingItemsLabel](ParamArray args As Object()) As String
            Return NameOf([ExistingItemsLabel])
        End Function
        Public Shared Function [ExistingPermissionsLabel](ParamArray args As Object()) As String
            Return NameOf([ExistingPermissionsLabel])
        End Function
        Public Shared Function [ExpressionText](ParamArray args As Object()) As String
            Return NameOf([ExpressionText])
        End Function
        Public Shared Function [ExtensionOfExeFile](ParamArray args As Object()) As String
            Return NameOf([ExtensionOfExeFile])
        End Function
        Public Shared Function [ExternalMetadataFileSelectorDialogTitle](ParamArray args As Object()) As String
            Return NameOf([ExternalMetadataFileSelectorDialogTitle])
        End Function
        Public Shared Function [FailedToProcessUserRequest](ParamArray args As Object()) As String
            Return NameOf([FailedToProcessUserRequest])
        End Function
        Public Shared Function [FileAdvancedPropertiesSelectAllCheckBoxName](ParamArray args As Object()) As String
            Return NameOf([FileAdvancedPropertiesSelectAllCheckBoxName])
        End Function
        Public Shared Function [FileApprovalColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FileApprovalColumnLabel])
        End Function
        Public Shared Function [FileApprovalCommentColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FileApprovalCommentColumnLabel])
        End Function
        Public Shared Function [FileApprovalCommentLabel](ParamArray args As Object()) As String
            Return NameOf([FileApprovalCommentLabel])
        End Function
        Public Shared Function [FileApprovalDefaultText](ParamArray args As Object()) As String
            Return NameOf([FileApprovalDefaultText])
        End Function
        Public Shared Function [FileApprovalLabel](ParamArray args As Object()) As String
            Return NameOf([FileApprovalLabel])
        End Function
        Public Shared Function [FileContentTypeColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FileContentTypeColumnLabel])
        End Function
        Public Shared Function [FileContentTypeLabel](ParamArray args As Object()) As String
            Return NameOf([FileContentTypeLabel])
        End Function
        Public Shared Function [FileContentTypeNameLabel](ParamArray args As Object()) As String
            Return NameOf([FileContentTypeNameLabel])
        End Function
        Public Shared Function [FileCreatedByErrorText](ParamArray args As Object()) As String
            Return NameOf([FileCreatedByErrorText])
        End Function
        Public Shared Function [FileCreatedDateErrorText](ParamArray args As Object()) As String
            Return NameOf([FileCreatedDateErrorText])
        End Function
        Public Shared Function [FileDefaultContentType](ParamArray args As Object()) As String
            Return NameOf([FileDefaultContentType])
        End Function
        Public Shared Function [FileFilterLabel](ParamArray args As Object()) As String
            Return NameOf([FileFilterLabel])
        End Function
        Public Shared Function [FileFilterSummaryLabel](ParamArray args As Object()) As String
            Return NameOf([FileFilterSummaryLabel])
        End Function
        Public Shared Function [FileModifiedByErrorText](ParamArray args As Object()) As String
            Return NameOf([FileModifiedByErrorText])
        End Function
        Public Shared Function [FileModifiedDateErrorText](ParamArray args As Object()) As String
            Return NameOf([FileModifiedDateErrorText])
        End Function
        Public Shared Function [FileModifiedDateValuePanel](ParamArray args As Object()) As String
            Return NameOf([FileModifiedDateValuePanel])
        End Function
        Public Shared Function [FileNameErrorText](ParamArray args As Object()) As String
            Return NameOf([FileNameErrorText])
        End Function
        Public Shared Function [FileOptionComboName](ParamArray args As Object()) As String
            Return NameOf([FileOptionComboName])
        End Function
        Public Shared Function [FileOptionsListTitle](ParamArray args As Object()) As String
            Return NameOf([FileOptionsListTitle])
        End Function
        Public Shared Function [FileOptionsTitle](ParamArray args As Object()) As String
            Return NameOf([FileOptionsTitle])
        End Function
        Public Shared Function [FilePanel](ParamArray args As Object()) As String
            Return NameOf([FilePanel])
        End Function
        Public Shared Function [FilePropertiesSelectAllCheckBoxName](ParamArray args As Object()) As String
            Return NameOf([FilePropertiesSelectAllCheckBoxName])
        End Function
        Public Shared Function [FilePropertiesTitle](ParamArray args As Object()) As String
            Return NameOf([FilePropertiesTitle])
        End Function
        Public Shared Function [FilePropertyItem1](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem1])
        End Function
        Public Shared Function [FilePropertyItem2](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem2])
        End Function
        Public Shared Function [FilePropertyItem3](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem3])
        End Function
        Public Shared Function [FilePropertyItem4](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem4])
        End Function
        Public Shared Function [FilePropertyItem5](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem5])
        End Function
        Public Shared Function [FilePropertyItem6](ParamArray args As Object()) As String
            Return NameOf([FilePropertyItem6])
        End Function
        Public Shared Function [FileSizeLimitLabel](ParamArray args As Object()) As String
            Return NameOf([FileSizeLimitLabel])
        End Function
        Public Shared Function [FileSubheading](ParamArray args As Object()) As String
            Return NameOf([FileSubheading])
        End Function
        Public Shared Function [FileSystemLogTitle](ParamArray args As Object()) As String
            Return NameOf([FileSystemLogTitle])
        End Function
        Public Shared Function [FileSystemProperty1](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty1])
        End Function
        Public Shared Function [FileSystemProperty10](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty10])
        End Function
        Public Shared Function [FileSystemProperty11](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty11])
        End Function
        Public Shared Function [FileSystemProperty12](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty12])
        End Function
        Public Shared Function [FileSystemProperty13](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty13])
        End Function
        Public Shared Function [FileSystemProperty14](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty14])
        End Function
        Public Shared Function [FileSystemProperty15](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty15])
        End Function
        Public Shared Function [FileSystemProperty16](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty16])
        End Function
        Public Shared Function [FileSystemProperty17](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty17])
        End Function
        Public Shared Function [FileSystemProperty18](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty18])
        End Function
        Public Shared Function [FileSystemProperty19](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty19])
        End Function
        Public Shared Function [FileSystemProperty2](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty2])
        End Function
        Public Shared Function [FileSystemProperty20](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty20])
        End Function
        Public Shared Function [FileSystemProperty21](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty21])
        End Function
        Public Shared Function [FileSystemProperty22](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty22])
        End Function
        Public Shared Function [FileSystemProperty23](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty23])
        End Function
        Public Shared Function [FileSystemProperty24](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty24])
        End Function
        Public Shared Function [FileSystemProperty25](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty25])
        End Function
        Public Shared Function [FileSystemProperty26](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty26])
        End Function
        Public Shared Function [FileSystemProperty27](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty27])
        End Function
        Public Shared Function [FileSystemProperty28](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty28])
        End Function
        Public Shared Function [FileSystemProperty29](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty29])
        End Function
        Public Shared Function [FileSystemProperty3](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty3])
        End Function
        Public Shared Function [FileSystemProperty30](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty30])
        End Function
        Public Shared Function [FileSystemProperty31](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty31])
        End Function
        Public Shared Function [FileSystemProperty4](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty4])
        End Function
        Public Shared Function [FileSystemProperty5](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty5])
        End Function
        Public Shared Function [FileSystemProperty6](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty6])
        End Function
        Public Shared Function [FileSystemProperty7](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty7])
        End Function
        Public Shared Function [FileSystemProperty8](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty8])
        End Function
        Public Shared Function [FileSystemProperty9](ParamArray args As Object()) As String
            Return NameOf([FileSystemProperty9])
        End Function
        Public Shared Function [FileTaskType](ParamArray args As Object()) As String
            Return NameOf([FileTaskType])
        End Function
        Public Shared Function [FillInAppend](ParamArray args As Object()) As String
            Return NameOf([FillInAppend])
        End Function
        Public Shared Function [FillInLabel](ParamArray args As Object()) As String
            Return NameOf([FillInLabel])
        End Function
        Public Shared Function [FillInPrepend](ParamArray args As Object()) As String
            Return NameOf([FillInPrepend])
        End Function
        Public Shared Function [FillInReplace](ParamArray args As Object()) As String
            Return NameOf([FillInReplace])
        End Function
        Public Shared Function [FilterSourcesLogTitle](ParamArray args As Object()) As String
            Return NameOf([FilterSourcesLogTitle])
        End Function
        Public Shared Function [FiltersTitle](ParamArray args As Object()) As String
            Return NameOf([FiltersTitle])
        End Function
        Public Shared Function [FirstSelectAnyUserProfileYouWantToRemove](ParamArray args As Object()) As String
            Return NameOf([FirstSelectAnyUserProfileYouWantToRemove])
        End Function
        Public Shared Function [FixedValuePrefix](ParamArray args As Object()) As String
            Return NameOf([FixedValuePrefix])
        End Function
        Public Shared Function [FlattenFoldersText](ParamArray args As Object()) As String
            Return NameOf([FlattenFoldersText])
        End Function
        Public Shared Function [FolderApprovalColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FolderApprovalColumnLabel])
        End Function
        Public Shared Function [FolderApprovalCommentColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FolderApprovalCommentColumnLabel])
        End Function
        Public Shared Function [FolderApprovalCommentLabel](ParamArray args As Object()) As String
            Return NameOf([FolderApprovalCommentLabel])
        End Function
        Public Shared Function [FolderApprovalLabel](ParamArray args As Object()) As String
            Return NameOf([FolderApprovalLabel])
        End Function
        Public Shared Function [FolderBrowserButtonName](ParamArray args As Object()) As String
            Return NameOf([FolderBrowserButtonName])
        End Function
        Public Shared Function [FolderBrowserDialogDescription](ParamArray args As Object()) As String
            Return NameOf([FolderBrowserDialogDescription])
        End Function
        Public Shared Function [FolderContentTypeColumnLabel](ParamArray args As Object()) As String
            Return NameOf([FolderContentTypeColumnLabel])
        End Function
        Public Shared Function [FolderContentTypeLabel](ParamArray args As Object()) As String
            Return NameOf([FolderContentTypeLabel])
        End Function
        Public Shared Function [FolderContentTypeNameLabel](ParamArray args As Object()) As String
            Return NameOf([FolderContentTypeNameLabel])
        End Function
        Public Shared Function [FolderCreatedDateErrorText](ParamArray args As Object()) As String
            Return NameOf([FolderCreatedDateErrorText])
        End Function
        Public Shared Function [FolderDefaultContentType](ParamArray args As Object()) As String
            Return NameOf([FolderDefaultContentType])
        End Function
        Public Shared Function [FolderFilterLabel](ParamArray args As Object()) As String
            Return NameOf([FolderFilterLabel])
        End Function
        Public Shared Function [FolderFilterSummaryLabel](ParamArray args As Object()) As String
            Return NameOf([FolderFilterSummaryLabel])
        End Function
        Public Shared Function [FolderGroupName](ParamArray args As Object()) As String
            Return NameOf([FolderGroupName])
        End Function
        Public Shared Function [FolderHandlingLabel](ParamArray args As Object()) As String
            Return NameOf([FolderHandlingLabel])
        End Function
        Public Shared Function [FolderLimitLabel](ParamArray args As Object()) As String
            Return NameOf([FolderLimitLabel])
        End Function
        Public Shared Function [FolderNameErrorText](ParamArray args As Object()) As String
            Return NameOf([FolderNameErrorText])
        End Function
        Public Shared Function [FolderPropertiesTitle](ParamArray args As Object()) As String
            Return NameOf([FolderPropertiesTitle])
        End Function
        Public Shared Function [FolderSubheading](ParamArray args As Object()) As String
            Return NameOf([FolderSubheading])
        End Function
        Public Shared Function [FontName](ParamArray args As Object()) As String
            Return NameOf([FontName])
        End Function
        Public Shared Function [Font_Name](ParamArray args As Object()) As String
            Return NameOf([Font_Name])
        End Function
        Public Shared Function [FormFontName](ParamArray args As Object()) As String
            Return NameOf([FormFontName])
        End Function
        Public Shared Function [FormIconKey](ParamArray args As Object()) As String
            Return NameOf([FormIconKey])
        End Function
        Public Shared Function [FormLoadText](ParamArray args As Object()) As String
            Return NameOf([FormLoadText])
        End Function
        Public Shared Function [FormName](ParamArray args As Object()) As String
            Return NameOf([FormName])
        End Function
        Public Shared Function [FormTitle](ParamArray args As Object()) As String
            Return NameOf([FormTitle])
        End Function
        Public Shared Function [Form_Name](ParamArray args As Object()) As String
            Return NameOf([Form_Name])
        End Function
        Public Shared Function [Form_Text](ParamArray args As Object()) As String
            Return NameOf([Form_Text])
        End Function
        Public Shared Function [FunctionBuilderCaption](ParamArray args As Object()) As String
            Return NameOf([FunctionBuilderCaption])
        End Function
        Public Shared Function [FunctionBuilderLogTitle](ParamArray args As Object()) As String
            Return NameOf([FunctionBuilderLogTitle])
        End Function
        Public Shared Function [FunctionValueLogTitle](ParamArray args As Object()) As String
            Return NameOf([FunctionValueLogTitle])
        End Function
        Public Shared Function [GRID_CATEGORY](ParamArray args As Object()) As String
            Return NameOf([GRID_CATEGORY])
        End Function
        Public Shared Function [GeneralDefaultText](ParamArray args As Object()) As String
            Return NameOf([GeneralDefaultText])
        End Function
        Public Shared Function [GetTaskStatusesMethod](ParamArray args As Object()) As String
            Return NameOf([GetTaskStatusesMethod])
        End Function
        Public Shared Function [GetWorkflowTaskDictionaryMethod](ParamArray args As Object()) As String
            Return NameOf([GetWorkflowTaskDictionaryMethod])
        End Function
        Public Shared Function [GrantPermissionsLabel](ParamArray args As Object()) As String
            Return NameOf([GrantPermissionsLabel])
        End Function
        Public Shared Function [GridHeader1](ParamArray args As Object()) As String
            Return NameOf([GridHeader1])
        End Function
        Public Shared Function [GridHeader2](ParamArray args As Object()) As String
            Return NameOf([GridHeader2])
        End Function
        Public Shared Function [GridHeader3](ParamArray args As Object()) As String
            Return NameOf([GridHeader3])
        End Function
        Public Shared Function [GridHeader4](ParamArray args As Object()) As String
            Return NameOf([GridHeader4])
        End Function
        Public Shared Function [GridMouseMoveLogTitle](ParamArray args As Object()) As String
            Return NameOf([GridMouseMoveLogTitle])
        End Function
        Public Shared Function [GridStart](ParamArray args As Object()) As String
            Return NameOf([GridStart])
        End Function
        Public Shared Function [GroupBox1](ParamArray args As Object()) As String
            Return NameOf([GroupBox1])
        End Function
        Public Shared Function [GroupBox1Name](ParamArray args As Object()) As String
            Return NameOf([GroupBox1Name])
        End Function
        Public Shared Function [GroupBox1Text](ParamArray args As Object()) As String
            Return NameOf([GroupBox1Text])
        End Function
        Public Shared Function [GroupBox1_Name](ParamArray args As Object()) As String
            Return NameOf([GroupBox1_Name])
        End Function
        Public Shared Function [GroupBox2Name](ParamArray args As Object()) As String
            Return NameOf([GroupBox2Name])
        End Function
        Public Shared Function [GroupBox2_Name](ParamArray args As Object()) As String
            Return NameOf([GroupBox2_Name])
        End Function
        Public Shared Function [GroupItem0](ParamArray args As Object()) As String
            Return NameOf([GroupItem0])
        End Function
        Public Shared Function [GroupItem1](ParamArray args As Object()) As String
            Return NameOf([GroupItem1])
        End Function
        Public Shared Function [GroupItem2](ParamArray args As Object()) As String
            Return NameOf([GroupItem2])
        End Function
        Public Shared Function [GroupItem3](ParamArray args As Object()) As String
            Return NameOf([GroupItem3])
        End Function
        Public Shared Function [GroupItem4](ParamArray args As Object()) As String
            Return NameOf([GroupItem4])
        End Function
        Public Shared Function [HTMLEXPORTER](ParamArray args As Object()) As String
            Return NameOf([HTMLEXPORTER])
        End Function
        Public Shared Function [HeaderLine1](ParamArray args As Object()) As String
            Return NameOf([HeaderLine1])
        End Function
        Public Shared Function [HeaderLine10](ParamArray args As Object()) As String
            Return NameOf([HeaderLine10])
        End Function
        Public Shared Function [HeaderLine11](ParamArray args As Object()) As String
            Return NameOf([HeaderLine11])
        End Function
        Public Shared Function [HeaderLine12](ParamArray args As Object()) As String
            Return NameOf([HeaderLine12])
        End Function
        Public Shared Function [HeaderLine13](ParamArray args As Object()) As String
            Return NameOf([HeaderLine13])
        End Function
        Public Shared Function [HeaderLine14](ParamArray args As Object()) As String
            Return NameOf([HeaderLine14])
        End Function
        Public Shared Function [HeaderLine15](ParamArray args As Object()) As String
            Return NameOf([HeaderLine15])
        End Function
        Public Shared Function [HeaderLine2](ParamArray args As Object()) As String
            Return NameOf([HeaderLine2])
        End Function
        Public Shared Function [HeaderLine3](ParamArray args As Object()) As String
            Return NameOf([HeaderLine3])
        End Function
        Public Shared Function [HeaderLine4](ParamArray args As Object()) As String
            Return NameOf([HeaderLine4])
        End Function
        Public Shared Function [HeaderLine5](ParamArray args As Object()) As String
            Return NameOf([HeaderLine5])
        End Function
        Public Shared Function [HeaderLine6](ParamArray args As Object()) As String
            Return NameOf([HeaderLine6])
        End Function
        Public Shared Function [HeaderLine7](ParamArray args As Object()) As String
            Return NameOf([HeaderLine7])
        End Function
        Public Shared Function [HeaderLine8](ParamArray args As Object()) As String
            Return NameOf([HeaderLine8])
        End Function
        Public Shared Function [HeaderLine9](ParamArray args As Object()) As String
            Return NameOf([HeaderLine9])
        End Function
        Public Shared Function [IMPORT_ACTIVITY_FAILED](ParamArray args As Object()) As String
            Return NameOf([IMPORT_ACTIVITY_FAILED])
        End Function
        Public Shared Function [IMPORT_APPLICATION_ACTIVITIES](ParamArray args As Object()) As String
            Return NameOf([IMPORT_APPLICATION_ACTIVITIES])
        End Function
        Public Shared Function [IMPORT_SITE_ACTIVITIES](ParamArray args As Object()) As String
            Return NameOf([IMPORT_SITE_ACTIVITIES])
        End Function
        Public Shared Function [INACTIVE_ACTIVITY_SUFFIX](ParamArray args As Object()) As String
            Return NameOf([INACTIVE_ACTIVITY_SUFFIX])
        End Function
        Public Shared Function [INACTIVE_LOG_SUFFIX](ParamArray args As Object()) As String
            Return NameOf([INACTIVE_LOG_SUFFIX])
        End Function
        Public Shared Function [INACTIVE_PROCESS_IMPORTING](ParamArray args As Object()) As String
            Return NameOf([INACTIVE_PROCESS_IMPORTING])
        End Function
        Public Shared Function [IgnoreFoldersText](ParamArray args As Object()) As String
            Return NameOf([IgnoreFoldersText])
        End Function
        Public Shared Function [IgnoreSharePermissionsText](ParamArray args As Object()) As String
            Return NameOf([IgnoreSharePermissionsText])
        End Function
        Public Shared Function [ImportFoldersLabel](ParamArray args As Object()) As String
            Return NameOf([ImportFoldersLabel])
        End Function
        Public Shared Function [IncludeMetadataLabel](ParamArray args As Object()) As String
            Return NameOf([IncludeMetadataLabel])
        End Function
        Public Shared Function [InheritFromFolderText](ParamArray args As Object()) As String
            Return NameOf([InheritFromFolderText])
        End Function
        Public Shared Function [InheritedApprovalColumnLabel](ParamArray args As Object()) As String
            Return NameOf([InheritedApprovalColumnLabel])
        End Function
        Public Shared Function [InheritedApprovalCommentLabel](ParamArray args As Object()) As String
            Return NameOf([InheritedApprovalCommentLabel])
        End Function
        Public Shared Function [InheritedApprovalText](ParamArray args As Object()) As String
            Return NameOf([InheritedApprovalText])
        End Function
        Public Shared Function [InheritedContentTypeNameLabel](ParamArray args As Object()) As String
            Return NameOf([InheritedContentTypeNameLabel])
        End Function
        Public Shared Function [InheritedContentTypeText](ParamArray args As Object()) As String
            Return NameOf([InheritedContentTypeText])
        End Function
        Public Shared Function [InheritedValuePrefix](ParamArray args As Object()) As String
            Return NameOf([InheritedValuePrefix])
        End Function
        Public Shared Function [Initializing](ParamArray args As Object()) As String
            Return NameOf([Initializing])
        End Function
        Public Shared Function [IntegratedSiteName](ParamArray args As Object()) As String
            Return NameOf([IntegratedSiteName])
        End Function
        Public Shared Function [IntroLine](ParamArray args As Object()) As String
            Return NameOf([IntroLine])
        End Function
        Public Shared Function [InvalidCharacterMessage](ParamArray args As Object()) As String
            Return NameOf([InvalidCharacterMessage])
        End Function
        Public Shared Function [InvalidCharactersFormat](ParamArray args As Object()) As String
            Return NameOf([InvalidCharactersFormat])
        End Function
        Public Shared Function [InvalidCharactersList](ParamArray args As Object()) As String
            Return NameOf([InvalidCharactersList])
        End Function
        Public Shared Function [InvalidName](ParamArray args As Object()) As String
            Return NameOf([InvalidName])
        End Function
        Public Shared Function [InvalidNameMessage](ParamArray args As Object()) As String
            Return NameOf([InvalidNameMessage])
        End Function
        Public Shared Function [InvalidStartMessage](ParamArray args As Object()) As String
            Return NameOf([InvalidStartMessage])
        End Function
        Public Shared Function [InvalidToken](ParamArray args As Object()) As String
            Return NameOf([InvalidToken])
        End Function
        Public Shared Function [IsAlreadyMapped](ParamArray args As Object()) As String
            Return NameOf([IsAlreadyMapped])
        End Function
        Public Shared Function [IsAlreadyMappedDoYouWantToOverwrite](ParamArray args As Object()) As String
            Return NameOf([IsAlreadyMappedDoYouWantToOverwrite])
        End Function
        Public Shared Function [IsAlreadyMappedToOtherDestinationDomain](ParamArray args As Object()) As String
            Return NameOf([IsAlreadyMappedToOtherDestinationDomain])
        End Function
        Public Shared Function [IsTemplateUsedInSourceMethod](ParamArray args As Object()) As String
            Return NameOf([IsTemplateUsedInSourceMethod])
        End Function
        Public Shared Function [IsTemplateUsedMethod](ParamArray args As Object()) As String
            Return NameOf([IsTemplateUsedMethod])
        End Function
        Public Shared Function [ItemCount1Attribute](ParamArray args As Object()) As String
            Return NameOf([ItemCount1Attribute])
        End Function
        Public Shared Function [ItemCount2Attribute](ParamArray args As Object()) As String
            Return NameOf([ItemCount2Attribute])
        End Function
        Public Shared Function [ItemListFormat](ParamArray args As Object()) As String
            Return NameOf([ItemListFormat])
        End Function
        Public Shared Function [ItemListSeparator](ParamArray args As Object()) As String
            Return NameOf([ItemListSeparator])
        End Function
        Public Shared Function [ItemSizeAttribute](ParamArray args As Object()) As String
            Return NameOf([ItemSizeAttribute])
        End Function
        Public Shared Function [ItemsGridName](ParamArray args As Object()) As String
            Return NameOf([ItemsGridName])
        End Function
        Public Shared Function [KeepListItemsText](ParamArray args As Object()) As String
            Return NameOf([KeepListItemsText])
        End Function
        Public Shared Function [KeepPermissionsText](ParamArray args As Object()) As String
            Return NameOf([KeepPermissionsText])
        End Function
        Public Shared Function [KeepStructureLabel](ParamArray args As Object()) As String
            Return NameOf([KeepStructureLabel])
        End Function
        Public Shared Function [KeepStructureMoveLabel](ParamArray args As Object()) As String
            Return NameOf([KeepStructureMoveLabel])
        End Function
        Public Shared Function [KeyCellEnd](ParamArray args As Object()) As String
            Return NameOf([KeyCellEnd])
        End Function
        Public Shared Function [KeyCellStart](ParamArray args As Object()) As String
            Return NameOf([KeyCellStart])
        End Function
        Public Shared Function [KeyColumnLabel](ParamArray args As Object()) As String
            Return NameOf([KeyColumnLabel])
        End Function
        Public Shared Function [LOG_SHEET_NAME](ParamArray args As Object()) As String
            Return NameOf([LOG_SHEET_NAME])
        End Function
        Public Shared Function [Label1](ParamArray args As Object()) As String
            Return NameOf([Label1])
        End Function
        Public Shared Function [Label1Name](ParamArray args As Object()) As String
            Return NameOf([Label1Name])
        End Function
        Public Shared Function [Label1Text](ParamArray args As Object()) As String
            Return NameOf([Label1Text])
        End Function
        Public Shared Function [Label1_Name](ParamArray args As Object()) As String
            Return NameOf([Label1_Name])
        End Function
        Public Shared Function [Label1_Text](ParamArray args As Object()) As String
            Return NameOf([Label1_Text])
        End Function
        Public Shared Function [Label2](ParamArray args As Object()) As String
            Return NameOf([Label2])
        End Function
        Public Shared Function [Label2Name](ParamArray args As Object()) As String
            Return NameOf([Label2Name])
        End Function
        Public Shared Function [Label2Text](ParamArray args As Object()) As String
            Return NameOf([Label2Text])
        End Function
        Public Shared Function [Label3](ParamArray args As Object()) As String
            Return NameOf([Label3])
        End Function
        Public Shared Function [Label3Name](ParamArray args As Object()) As String
            Return NameOf([Label3Name])
        End Function
        Public Shared Function [Label3Text](ParamArray args As Object()) As String
            Return NameOf([Label3Text])
        End Function
        Public Shared Function [Label3_Name](ParamArray args As Object()) As String
            Return NameOf([Label3_Name])
        End Function
        Public Shared Function [Label3_Text](ParamArray args As Object()) As String
            Return NameOf([Label3_Text])
        End Function
        Public Shared Function [Label4](ParamArray args As Object()) As String
            Return NameOf([Label4])
        End Function
        Public Shared Function [Label4_Name](ParamArray args As Object()) As String
            Return NameOf([Label4_Name])
        End Function
        Public Shared Function [Label4_Text](ParamArray args As Object()) As String
            Return NameOf([Label4_Text])
        End Function
        Public Shared Function [Label5](ParamArray args As Object()) As String
            Return NameOf([Label5])
        End Function
        Public Shared Function [Label5Name](ParamArray args As Object()) As String
            Return NameOf([Label5Name])
        End Function
        Public Shared Function [Label5_Name](ParamArray args As Object()) As String
            Return NameOf([Label5_Name])
        End Function
        Public Shared Function [Label5_Text](ParamArray args As Object()) As String
            Return NameOf([Label5_Text])
        End Function
        Public Shared Function [Label6_Name](ParamArray args As Object()) As String
            Return NameOf([Label6_Name])
        End Function
        Public Shared Function [Label6_Text](ParamArray args As Object()) As String
            Return NameOf([Label6_Text])
        End Function
        Public Shared Function [Label7_Name](ParamArray args As Object()) As String
            Return NameOf([Label7_Name])
        End Function
        Public Shared Function [Label7_Text](ParamArray args As Object()) As String
            Return NameOf([Label7_Text])
        End Function
        Public Shared Function [LblFileNameName](ParamArray args As Object()) As String
            Return NameOf([LblFileNameName])
        End Function
        Public Shared Function [LibraryBrowserFormLogName](ParamArray args As Object()) As String
            Return NameOf([LibraryBrowserFormLogName])
        End Function
        Public Shared Function [LibraryColumnsView_Name](ParamArray args As Object()) As String
            Return NameOf([LibraryColumnsView_Name])
        End Function
        Public Shared Function [LibraryList_Name](ParamArray args As Object()) As String
            Return NameOf([LibraryList_Name])
        End Function
        Public Shared Function [LinkHrefPrefix](ParamArray args As Object()) As String
            Return NameOf([LinkHrefPrefix])
        End Function
        Public Shared Function [LinkRowEnd](ParamArray args As Object()) As String
            Return NameOf([LinkRowEnd])
        End Function
        Public Shared Function [LinkRowStart](ParamArray args As Object()) As String
            Return NameOf([LinkRowStart])
        End Function
        Public Shared Function [LinkSuffix](ParamArray args As Object()) As String
            Return NameOf([LinkSuffix])
        End Function
        Public Shared Function [LinkTextPrefix](ParamArray args As Object()) As String
            Return NameOf([LinkTextPrefix])
        End Function
        Public Shared Function [ListSubfoldersLabel](ParamArray args As Object()) As String
            Return NameOf([ListSubfoldersLabel])
        End Function
        Public Shared Function [ListTaskType](ParamArray args As Object()) As String
            Return NameOf([ListTaskType])
        End Function
        Public Shared Function [LoadDestinationPermission](ParamArray args As Object()) As String
            Return NameOf([LoadDestinationPermission])
        End Function
        Public Shared Function [LoadDestinationProperty](ParamArray args As Object()) As String
            Return NameOf([LoadDestinationProperty])
        End Function
        Public Shared Function [LoadDestinationUsers](ParamArray args As Object()) As String
            Return NameOf([LoadDestinationUsers])
        End Function
        Public Shared Function [LoadLibraryColumnsLog](ParamArray args As Object()) As String
            Return NameOf([LoadLibraryColumnsLog])
        End Function
        Public Shared Function [LoadLibraryColumnsProcess](ParamArray args As Object()) As String
            Return NameOf([LoadLibraryColumnsProcess])
        End Function
        Public Shared Function [LoadLibraryIntoViewLogName](ParamArray args As Object()) As String
            Return NameOf([LoadLibraryIntoViewLogName])
        End Function
        Public Shared Function [LoadLibraryLogName](ParamArray args As Object()) As String
            Return NameOf([LoadLibraryLogName])
        End Function
        Public Shared Function [LoadLibraryProcess](ParamArray args As Object()) As String
            Return NameOf([LoadLibraryProcess])
        End Function
        Public Shared Function [LoadMappingProperty](ParamArray args As Object()) As String
            Return NameOf([LoadMappingProperty])
        End Function
        Public Shared Function [LoadMappingSettings](ParamArray args As Object()) As String
            Return NameOf([LoadMappingSettings])
        End Function
        Public Shared Function [LoadMappingTemplate](ParamArray args As Object()) As String
            Return NameOf([LoadMappingTemplate])
        End Function
        Public Shared Function [LoadWebSiteCollectionLogName](ParamArray args As Object()) As String
            Return NameOf([LoadWebSiteCollectionLogName])
        End Function
        Public Shared Function [LoadingDomains](ParamArray args As Object()) As String
            Return NameOf([LoadingDomains])
        End Function
        Public Shared Function [LoadingProfilesStatus](ParamArray args As Object()) As String
            Return NameOf([LoadingProfilesStatus])
        End Function
        Public Shared Function [LoadingTheUserProfiles](ParamArray args As Object()) As String
            Return NameOf([LoadingTheUserProfiles])
        End Function
        Public Shared Function [LogAccessSettings](ParamArray args As Object()) As String
            Return NameOf([LogAccessSettings])
        End Function
        Public Shared Function [LogAccountDescription](ParamArray args As Object()) As String
            Return NameOf([LogAccountDescription])
        End Function
        Public Shared Function [LogApprovalStatusSettings](ParamArray args As Object()) As String
            Return NameOf([LogApprovalStatusSettings])
        End Function
        Public Shared Function [LogBuildSummary](ParamArray args As Object()) As String
            Return NameOf([LogBuildSummary])
        End Function
        Public Shared Function [LogContentTypeSettings](ParamArray args As Object()) As String
            Return NameOf([LogContentTypeSettings])
        End Function
        Public Shared Function [LogDateSettings](ParamArray args As Object()) As String
            Return NameOf([LogDateSettings])
        End Function
        Public Shared Function [LogDocumentStatus](ParamArray args As Object()) As String
            Return NameOf([LogDocumentStatus])
        End Function
        Public Shared Function [LogInitializeSummary](ParamArray args As Object()) As String
            Return NameOf([LogInitializeSummary])
        End Function
        Public Shared Function [LogMappingDetails](ParamArray args As Object()) As String
            Return NameOf([LogMappingDetails])
        End Function
        Public Shared Function [LogMappingFiles](ParamArray args As Object()) As String
            Return NameOf([LogMappingFiles])
        End Function
        Public Shared Function [LogMetadataSource](ParamArray args As Object()) As String
            Return NameOf([LogMetadataSource])
        End Function
        Public Shared Function [LogMoveSettings](ParamArray args As Object()) As String
            Return NameOf([LogMoveSettings])
        End Function
        Public Shared Function [LogPermissionSettings](ParamArray args As Object()) As String
            Return NameOf([LogPermissionSettings])
        End Function
        Public Shared Function [LogReservedSection](ParamArray args As Object()) As String
            Return NameOf([LogReservedSection])
        End Function
        Public Shared Function [LogRunOptions](ParamArray args As Object()) As String
            Return NameOf([LogRunOptions])
        End Function
        Public Shared Function [LogSiteAccount](ParamArray args As Object()) As String
            Return NameOf([LogSiteAccount])
        End Function
        Public Shared Function [LogSourceFile](ParamArray args As Object()) As String
            Return NameOf([LogSourceFile])
        End Function
        Public Shared Function [LogSourceMacro](ParamArray args As Object()) As String
            Return NameOf([LogSourceMacro])
        End Function
        Public Shared Function [LogSourceMapping](ParamArray args As Object()) As String
            Return NameOf([LogSourceMapping])
        End Function
        Public Shared Function [LogSourceSection](ParamArray args As Object()) As String
            Return NameOf([LogSourceSection])
        End Function
        Public Shared Function [LogSourceSettings](ParamArray args As Object()) As String
            Return NameOf([LogSourceSettings])
        End Function
        Public Shared Function [LogSourceSummary](ParamArray args As Object()) As String
            Return NameOf([LogSourceSummary])
        End Function
        Public Shared Function [LogTargetSettings](ParamArray args As Object()) As String
            Return NameOf([LogTargetSettings])
        End Function
        Public Shared Function [LogTaskAccount](ParamArray args As Object()) As String
            Return NameOf([LogTaskAccount])
        End Function
        Public Shared Function [LogUserSettings](ParamArray args As Object()) As String
            Return NameOf([LogUserSettings])
        End Function
        Public Shared Function [LoginInformation](ParamArray args As Object()) As String
            Return NameOf([LoginInformation])
        End Function
        Public Shared Function [MacroBuilderButtonName](ParamArray args As Object()) As String
            Return NameOf([MacroBuilderButtonName])
        End Function
        Public Shared Function [MacroBuilderLogTitle](ParamArray args As Object()) As String
            Return NameOf([MacroBuilderLogTitle])
        End Function
        Public Shared Function [MacroHeaderDescription](ParamArray args As Object()) As String
            Return NameOf([MacroHeaderDescription])
        End Function
        Public Shared Function [MacroHeaderTitle](ParamArray args As Object()) As String
            Return NameOf([MacroHeaderTitle])
        End Function
        Public Shared Function [MacroTokenKey1](ParamArray args As Object()) As String
            Return NameOf([MacroTokenKey1])
        End Function
        Public Shared Function [MacroTokenKey2](ParamArray args As Object()) As String
            Return NameOf([MacroTokenKey2])
        End Function
        Public Shared Function [MacroTokenKey3](ParamArray args As Object()) As String
            Return NameOf([MacroTokenKey3])
        End Function
        Public Shared Function [MacroTokenKey4](ParamArray args As Object()) As String
            Return NameOf([MacroTokenKey4])
        End Function
        Public Shared Function [MacroTokenKey5](ParamArray args As Object()) As String
            Return NameOf([MacroTokenKey5])
        End Function
        Public Shared Function [MacroTokenValue2](ParamArray args As Object()) As String
            Return NameOf([MacroTokenValue2])
        End Function
        Public Shared Function [MacroTokenValue3](ParamArray args As Object()) As String
            Return NameOf([MacroTokenValue3])
        End Function
        Public Shared Function [MacroTokenValue4](ParamArray args As Object()) As String
            Return NameOf([MacroTokenValue4])
        End Function
        Public Shared Function [MappedUserPrefix](ParamArray args As Object()) As String
            Return NameOf([MappedUserPrefix])
        End Function
        Public Shared Function [MappedUserText](ParamArray args As Object()) As String
            Return NameOf([MappedUserText])
        End Function
        Public Shared Function [MappingError](ParamArray args As Object()) As String
            Return NameOf([MappingError])
        End Function
        Public Shared Function [MappingExistsPrefix](ParamArray args As Object()) As String
            Return NameOf([MappingExistsPrefix])
        End Function
        Public Shared Function [MappingExistsSuffix](ParamArray args As Object()) As String
            Return NameOf([MappingExistsSuffix])
        End Function
        Public Shared Function [MappingFileExtension](ParamArray args As Object()) As String
            Return NameOf([MappingFileExtension])
        End Function
        Public Shared Function [MappingFilesTitle](ParamArray args As Object()) As String
            Return NameOf([MappingFilesTitle])
        End Function
        Public Shared Function [MappingFormLogName](ParamArray args As Object()) As String
            Return NameOf([MappingFormLogName])
        End Function
        Public Shared Function [MappingFormLogSource](ParamArray args As Object()) As String
            Return NameOf([MappingFormLogSource])
        End Function
        Public Shared Function [MappingGeneralFolder](ParamArray args As Object()) As String
            Return NameOf([MappingGeneralFolder])
        End Function
        Public Shared Function [MappingTitlePrefix](ParamArray args As Object()) As String
            Return NameOf([MappingTitlePrefix])
        End Function
        Public Shared Function [MatchAllText](ParamArray args As Object()) As String
            Return NameOf([MatchAllText])
        End Function
        Public Shared Function [MatchAnyText](ParamArray args As Object()) As String
            Return NameOf([MatchAnyText])
        End Function
        Public Shared Function [MaxFileNameLengthCheckBox](ParamArray args As Object()) As String
            Return NameOf([MaxFileNameLengthCheckBox])
        End Function
        Public Shared Function [MaxFileNameLengthTextBox](ParamArray args As Object()) As String
            Return NameOf([MaxFileNameLengthTextBox])
        End Function
        Public Shared Function [MaxFolderNameLengthCheckBox](ParamArray args As Object()) As String
            Return NameOf([MaxFolderNameLengthCheckBox])
        End Function
        Public Shared Function [MaxFolderNameLengthTextBox](ParamArray args As Object()) As String
            Return NameOf([MaxFolderNameLengthTextBox])
        End Function
        Public Shared Function [MergeFoldersText](ParamArray args As Object()) As String
            Return NameOf([MergeFoldersText])
        End Function
        Public Shared Function [Metadata](ParamArray args As Object()) As String
            Return NameOf([Metadata])
        End Function
        Public Shared Function [MetadataColumnCaption](ParamArray args As Object()) As String
            Return NameOf([MetadataColumnCaption])
        End Function
        Public Shared Function [MetadataColumnMissingMessage](ParamArray args As Object()) As String
            Return NameOf([MetadataColumnMissingMessage])
        End Function
        Public Shared Function [MetadataFile](ParamArray args As Object()) As String
            Return NameOf([MetadataFile])
        End Function
        Public Shared Function [MetadataFileLabelCell](ParamArray args As Object()) As String
            Return NameOf([MetadataFileLabelCell])
        End Function
        Public Shared Function [MetadataFileMissingStart](ParamArray args As Object()) As String
            Return NameOf([MetadataFileMissingStart])
        End Function
        Public Shared Function [MetadataFileToolStripMenuItem](ParamArray args As Object()) As String
            Return NameOf([MetadataFileToolStripMenuItem])
        End Function
        Public Shared Function [MetadataFileValueStart](ParamArray args As Object()) As String
            Return NameOf([MetadataFileValueStart])
        End Function
        Public Shared Function [MetadataSourceTitle](ParamArray args As Object()) As String
            Return NameOf([MetadataSourceTitle])
        End Function
        Public Shared Function [MiniToolStripName](ParamArray args As Object()) As String
            Return NameOf([MiniToolStripName])
        End Function
        Public Shared Function [ModifiedByLabel](ParamArray args As Object()) As String
            Return NameOf([ModifiedByLabel])
        End Function
        Public Shared Function [ModifiedByProperty](ParamArray args As Object()) As String
            Return NameOf([ModifiedByProperty])
        End Function
        Public Shared Function [ModifiedDateLabel](ParamArray args As Object()) As String
            Return NameOf([ModifiedDateLabel])
        End Function
        Public Shared Function [ModifiedDateProperty](ParamArray args As Object()) As String
            Return NameOf([ModifiedDateProperty])
        End Function
        Public Shared Function [ModuleName](ParamArray args As Object()) As String
            Return NameOf([ModuleName])
        End Function
        Public Shared Function [MoveButtonName](ParamArray args As Object()) As String
            Return NameOf([MoveButtonName])
        End Function
        Public Shared Function [MoveDestinationLabel](ParamArray args As Object()) As String
            Return NameOf([MoveDestinationLabel])
        End Function
        Public Shared Function [MoveFilesPageClassName](ParamArray args As Object()) As String
            Return NameOf([MoveFilesPageClassName])
        End Function
        Public Shared Function [MoveFilesPageDescription](ParamArray args As Object()) As String
            Return NameOf([MoveFilesPageDescription])
        End Function
        Public Shared Function [MoveFilesPageName](ParamArray args As Object()) As String
            Return NameOf([MoveFilesPageName])
        End Function
        Public Shared Function [MoveFilesPageTitle](ParamArray args As Object()) As String
            Return NameOf([MoveFilesPageTitle])
        End Function
        Public Shared Function [MoveLabelName](ParamArray args As Object()) As String
            Return NameOf([MoveLabelName])
        End Function
        Public Shared Function [MoveLabelText](ParamArray args As Object()) As String
            Return NameOf([MoveLabelText])
        End Function
        Public Shared Function [MoveNoName](ParamArray args As Object()) As String
            Return NameOf([MoveNoName])
        End Function
        Public Shared Function [MoveOptionItem1](ParamArray args As Object()) As String
            Return NameOf([MoveOptionItem1])
        End Function
        Public Shared Function [MoveOptionItem2](ParamArray args As Object()) As String
            Return NameOf([MoveOptionItem2])
        End Function
        Public Shared Function [MoveOptionItem3](ParamArray args As Object()) As String
            Return NameOf([MoveOptionItem3])
        End Function
        Public Shared Function [MoveOptionLabel](ParamArray args As Object()) As String
            Return NameOf([MoveOptionLabel])
        End Function
        Public Shared Function [MoveOptionLabelName](ParamArray args As Object()) As String
            Return NameOf([MoveOptionLabelName])
        End Function
        Public Shared Function [MoveOptionLabelText](ParamArray args As Object()) As String
            Return NameOf([MoveOptionLabelText])
        End Function
        Public Shared Function [MovePanelName](ParamArray args As Object()) As String
            Return NameOf([MovePanelName])
        End Function
        Public Shared Function [MoveSettingsTitle](ParamArray args As Object()) As String
            Return NameOf([MoveSettingsTitle])
        End Function
        Public Shared Function [MoveText](ParamArray args As Object()) As String
            Return NameOf([MoveText])
        End Function
        Public Shared Function [MoveYesName](ParamArray args As Object()) As String
            Return NameOf([MoveYesName])
        End Function
        Public Shared Function [NameColumnLabel](ParamArray args As Object()) As String
            Return NameOf([NameColumnLabel])
        End Function
        Public Shared Function [NameEmptyMessage](ParamArray args As Object()) As String
            Return NameOf([NameEmptyMessage])
        End Function
        Public Shared Function [NameProperty](ParamArray args As Object()) As String
            Return NameOf([NameProperty])
        End Function
        Public Shared Function [NameTooLongMessage](ParamArray args As Object()) As String
            Return NameOf([NameTooLongMessage])
        End Function
        Public Shared Function [NewItemStatusText](ParamArray args As Object()) As String
            Return NameOf([NewItemStatusText])
        End Function
        Public Shared Function [NewItemTypeText](ParamArray args As Object()) As String
            Return NameOf([NewItemTypeText])
        End Function
        Public Shared Function [NewLine](ParamArray args As Object()) As String
            Return NameOf([NewLine])
        End Function
        Public Shared Function [NewVersionText](ParamArray args As Object()) As String
            Return NameOf([NewVersionText])
        End Function
        Public Shared Function [NoActivityFoundText](ParamArray args As Object()) As String
            Return NameOf([NoActivityFoundText])
        End Function
        Public Shared Function [NoApprovalStatusText](ParamArray args As Object()) As String
            Return NameOf([NoApprovalStatusText])
        End Function
        Public Shared Function [NoApprovalText](ParamArray args As Object()) As String
            Return NameOf([NoApprovalText])
        End Function
        Public Shared Function [NoChangeOptionText](ParamArray args As Object()) As String
            Return NameOf([NoChangeOptionText])
        End Function
        Public Shared Function [NoCommentText](ParamArray args As Object()) As String
            Return NameOf([NoCommentText])
        End Function
        Public Shared Function [NoDateValueText](ParamArray args As Object()) As String
            Return NameOf([NoDateValueText])
        End Function
        Public Shared Function [NoDomainUserFound](ParamArray args As Object()) As String
            Return NameOf([NoDomainUserFound])
        End Function
        Public Shared Function [NoMappingRequired](ParamArray args As Object()) As String
            Return NameOf([NoMappingRequired])
        End Function
        Public Shared Function [NoMappingText](ParamArray args As Object()) As String
            Return NameOf([NoMappingText])
        End Function
        Public Shared Function [NoMappingWasSelectedForDestinationPermissions](ParamArray args As Object()) As String
            Return NameOf([NoMappingWasSelectedForDestinationPermissions])
        End Function
        Public Shared Function [NoMoveItemsMessage](ParamArray args As Object()) As String
            Return NameOf([NoMoveItemsMessage])
        End Function
        Public Shared Function [NoNtfsMappingText](ParamArray args As Object()) As String
            Return NameOf([NoNtfsMappingText])
        End Function
        Public Shared Function [NoResultMessage](ParamArray args As Object()) As String
            Return NameOf([NoResultMessage])
        End Function
        Public Shared Function [NoText](ParamArray args As Object()) As String
            Return NameOf([NoText])
        End Function
        Public Shared Function [NoneProfile](ParamArray args As Object()) As String
            Return NameOf([NoneProfile])
        End Function
        Public Shared Function [NoneText](ParamArray args As Object()) As String
            Return NameOf([NoneText])
        End Function
        Public Shared Function [NotesDefaultText](ParamArray args As Object()) As String
            Return NameOf([NotesDefaultText])
        End Function
        Public Shared Function [NotesLine](ParamArray args As Object()) As String
            Return NameOf([NotesLine])
        End Function
        Public Shared Function [NtfsMappingLabel](ParamArray args As Object()) As String
            Return NameOf([NtfsMappingLabel])
        End Function
        Public Shared Function [NtfsMappingText](ParamArray args As Object()) As String
            Return NameOf([NtfsMappingText])
        End Function
        Public Shared Function [NumberDefaultText](ParamArray args As Object()) As String
            Return NameOf([NumberDefaultText])
        End Function
        Public Shared Function [OKButton_Name](ParamArray args As Object()) As String
            Return NameOf([OKButton_Name])
        End Function
        Public Shared Function [OKButton_Text](ParamArray args As Object()) As String
            Return NameOf([OKButton_Text])
        End Function
        Public Shared Function [OKText](ParamArray args As Object()) As String
            Return NameOf([OKText])
        End Function
        Public Shared Function [ON_BUILD_EXPORT_NAME](ParamArray args As Object()) As String
            Return NameOf([ON_BUILD_EXPORT_NAME])
        End Function
        Public Shared Function [ON_IMPORT_DETAILS](ParamArray args As Object()) As String
            Return NameOf([ON_IMPORT_DETAILS])
        End Function
        Public Shared Function [ON_OPEN_LOG](ParamArray args As Object()) As String
            Return NameOf([ON_OPEN_LOG])
        End Function
        Public Shared Function [ON_READ_DETAILS](ParamArray args As Object()) As String
            Return NameOf([ON_READ_DETAILS])
        End Function
        Public Shared Function [ON_SITE_VIEW_CHANGED](ParamArray args As Object()) As String
            Return NameOf([ON_SITE_VIEW_CHANGED])
        End Function
        Public Shared Function [ON_WEB_VIEW_CHANGED](ParamArray args As Object()) As String
            Return NameOf([ON_WEB_VIEW_CHANGED])
        End Function
        Public Shared Function [OPEN_APPLICATION_LOG_FAILED](ParamArray args As Object()) As String
            Return NameOf([OPEN_APPLICATION_LOG_FAILED])
        End Function
        Public Shared Function [OPEN_SITE_LOG_FAILED](ParamArray args As Object()) As String
            Return NameOf([OPEN_SITE_LOG_FAILED])
        End Function
        Public Shared Function [Office365AuthenticationAll](ParamArray args As Object()) As String
            Return NameOf([Office365AuthenticationAll])
        End Function
        Public Shared Function [Office365AuthenticationLive](ParamArray args As Object()) As String
            Return NameOf([Office365AuthenticationLive])
        End Function
        Public Shared Function [Office365AuthenticationOnlinePassword](ParamArray args As Object()) As String
            Return NameOf([Office365AuthenticationOnlinePassword])
        End Function
        Public Shared Function [OkButtonName](ParamArray args As Object()) As String
            Return NameOf([OkButtonName])
        End Function
        Public Shared Function [OkButtonText](ParamArray args As Object()) As String
            Return NameOf([OkButtonText])
        End Function
        Public Shared Function [OnCollectLogSource](ParamArray args As Object()) As String
            Return NameOf([OnCollectLogSource])
        End Function
        Public Shared Function [OnShown](ParamArray args As Object()) As String
            Return NameOf([OnShown])
        End Function
        Public Shared Function [OpenSettingsLogMethod](ParamArray args As Object()) As String
            Return NameOf([OpenSettingsLogMethod])
        End Function
        Public Shared Function [OptionalLabel](ParamArray args As Object()) As String
            Return NameOf([OptionalLabel])
        End Function
        Public Shared Function [OverrideCheckOutText](ParamArray args As Object()) As String
            Return NameOf([OverrideCheckOutText])
        End Function
        Public Shared Function [OverwriteExistingText](ParamArray args As Object()) As String
            Return NameOf([OverwriteExistingText])
        End Function
        Public Shared Function [OverwriteListItemsText](ParamArray args As Object()) As String
            Return NameOf([OverwriteListItemsText])
        End Function
        Public Shared Function [OverwriteMoveLabel](ParamArray args As Object()) As String
            Return NameOf([OverwriteMoveLabel])
        End Function
        Public Shared Function [PROCESS_WRITING_TO_REPORT](ParamArray args As Object()) As String
            Return NameOf([PROCESS_WRITING_TO_REPORT])
        End Function
        Public Shared Function [Panel1Name](ParamArray args As Object()) As String
            Return NameOf([Panel1Name])
        End Function
        Public Shared Function [Panel1_Name](ParamArray args As Object()) As String
            Return NameOf([Panel1_Name])
        End Function
        Public Shared Function [Panel2Name](ParamArray args As Object()) As String
            Return NameOf([Panel2Name])
        End Function
        Public Shared Function [Panel3Name](ParamArray args As Object()) As String
            Return NameOf([Panel3Name])
        End Function
        Public Shared Function [PasswordLabel_Name](ParamArray args As Object()) As String
            Return NameOf([PasswordLabel_Name])
        End Function
        Public Shared Function [PasswordLabel_Text](ParamArray args As Object()) As String
            Return NameOf([PasswordLabel_Text])
        End Function
        Public Shared Function [PasswordTextBox_Name](ParamArray args As Object()) As String
            Return NameOf([PasswordTextBox_Name])
        End Function
        Public Shared Function [PathSeparator](ParamArray args As Object()) As String
            Return NameOf([PathSeparator])
        End Function
        Public Shared Function [PendingLinkPrefix](ParamArray args As Object()) As String
            Return NameOf([PendingLinkPrefix])
        End Function
        Public Shared Function [PendingLinkSuffix](ParamArray args As Object()) As String
            Return NameOf([PendingLinkSuffix])
        End Function
        Public Shared Function [PerCentCompleted](ParamArray args As Object()) As String
            Return NameOf([PerCentCompleted])
        End Function
        Public Shared Function [PermissionGridHeader1](ParamArray args As Object()) As String
            Return NameOf([PermissionGridHeader1])
        End Function
        Public Shared Function [PermissionGridHeader2](ParamArray args As Object()) As String
            Return NameOf([PermissionGridHeader2])
        End Function
        Public Shared Function [PermissionGroupName](ParamArray args As Object()) As String
            Return NameOf([PermissionGroupName])
        End Function
        Public Shared Function [PermissionMappingCaption](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingCaption])
        End Function
        Public Shared Function [PermissionMappingLabel](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingLabel])
        End Function
        Public Shared Function [PermissionMappingPrefix](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingPrefix])
        End Function
        Public Shared Function [PermissionMappingTitlePrefix](ParamArray args As Object()) As String
            Return NameOf([PermissionMappingTitlePrefix])
        End Function
        Public Shared Function [PermissionPanel](ParamArray args As Object()) As String
            Return NameOf([PermissionPanel])
        End Function
        Public Shared Function [PermissionsGroupsGroupName](ParamArray args As Object()) As String
            Return NameOf([PermissionsGroupsGroupName])
        End Function
        Public Shared Function [PermissionsLoadingError](ParamArray args As Object()) As String
            Return NameOf([PermissionsLoadingError])
        End Function
        Public Shared Function [PermissionsTitle](ParamArray args As Object()) As String
            Return NameOf([PermissionsTitle])
        End Function
        Public Shared Function [PlaceholderEnd](ParamArray args As Object()) As String
            Return NameOf([PlaceholderEnd])
        End Function
        Public Shared Function [PlaceholderStart](ParamArray args As Object()) As String
            Return NameOf([PlaceholderStart])
        End Function
        Public Shared Function [PleaseSelectDestinationAccount](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectDestinationAccount])
        End Function
        Public Shared Function [PleaseSelectDestinationDomain](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectDestinationDomain])
        End Function
        Public Shared Function [PleaseSelectDestinationPermissions](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectDestinationPermissions])
        End Function
        Public Shared Function [PleaseSelectSourceAccount](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectSourceAccount])
        End Function
        Public Shared Function [PleaseSelectSourceDomain](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectSourceDomain])
        End Function
        Public Shared Function [PleaseSelectSourcePermission](ParamArray args As Object()) As String
            Return NameOf([PleaseSelectSourcePermission])
        End Function
        Public Shared Function [PleaseWait](ParamArray args As Object()) As String
            Return NameOf([PleaseWait])
        End Function
        Public Shared Function [PleaseWaitRemovingTheSelectedUserProfiles](ParamArray args As Object()) As String
            Return NameOf([PleaseWaitRemovingTheSelectedUserProfiles])
        End Function
        Public Shared Function [PrefixText](ParamArray args As Object()) As String
            Return NameOf([PrefixText])
        End Function
        Public Shared Function [PreparationCycle](ParamArray args As Object()) As String
            Return NameOf([PreparationCycle])
        End Function
        Public Shared Function [ProcessCompletedMessage](ParamArray args As Object()) As String
            Return NameOf([ProcessCompletedMessage])
        End Function
        Public Shared Function [ProcessStartLogName](ParamArray args As Object()) As String
            Return NameOf([ProcessStartLogName])
        End Function
        Public Shared Function [ProcessingListsStatus](ParamArray args As Object()) As String
            Return NameOf([ProcessingListsStatus])
        End Function
        Public Shared Function [Profile](ParamArray args As Object()) As String
            Return NameOf([Profile])
        End Function
        Public Shared Function [ProfileLabelName](ParamArray args As Object()) As String
            Return NameOf([ProfileLabelName])
        End Function
        Public Shared Function [ProfileLabelText](ParamArray args As Object()) As String
            Return NameOf([ProfileLabelText])
        End Function
        Public Shared Function [ProfileListName](ParamArray args As Object()) As String
            Return NameOf([ProfileListName])
        End Function
        Public Shared Function [ProfileList_Name](ParamArray args As Object()) As String
            Return NameOf([ProfileList_Name])
        End Function
        Public Shared Function [ProfileManagerButton_Name](ParamArray args As Object()) As String
            Return NameOf([ProfileManagerButton_Name])
        End Function
        Public Shared Function [ProfileManagerButton_Text](ParamArray args As Object()) As String
            Return NameOf([ProfileManagerButton_Text])
        End Function
        Public Shared Function [ProgressStatusText](ParamArray args As Object()) As String
            Return NameOf([ProgressStatusText])
        End Function
        Public Shared Function [ProtectedItemName1](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName1])
        End Function
        Public Shared Function [ProtectedItemName2](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName2])
        End Function
        Public Shared Function [ProtectedItemName3](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName3])
        End Function
        Public Shared Function [ProtectedItemName4](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName4])
        End Function
        Public Shared Function [ProtectedItemName5](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName5])
        End Function
        Public Shared Function [ProtectedItemName6](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName6])
        End Function
        Public Shared Function [ProtectedItemName7](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName7])
        End Function
        Public Shared Function [ProtectedItemName8](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName8])
        End Function
        Public Shared Function [ProtectedItemName9](ParamArray args As Object()) As String
            Return NameOf([ProtectedItemName9])
        End Function
        Public Shared Function [ProvideURLNotice](ParamArray args As Object()) As String
            Return NameOf([ProvideURLNotice])
        End Function
        Public Shared Function [PublishText](ParamArray args As Object()) As String
            Return NameOf([PublishText])
        End Function
        Public Shared Function [PublishwithoutWorkflow](ParamArray args As Object()) As String
            Return NameOf([PublishwithoutWorkflow])
        End Function
        Public Shared Function [QUERY_ACTIVITY_RESULTS](ParamArray args As Object()) As String
            Return NameOf([QUERY_ACTIVITY_RESULTS])
        End Function
        Public Shared Function [QUERY_ACTIVITY_RESULTS_COUNT](ParamArray args As Object()) As String
            Return NameOf([QUERY_ACTIVITY_RESULTS_COUNT])
        End Function
        Public Shared Function [QUERY_WEB_RESULTS](ParamArray args As Object()) As String
            Return NameOf([QUERY_WEB_RESULTS])
        End Function
        Public Shared Function [QUERY_WEB_RESULTS_COUNT](ParamArray args As Object()) As String
            Return NameOf([QUERY_WEB_RESULTS_COUNT])
        End Function
        Public Shared Function [QueryLabelName](ParamArray args As Object()) As String
            Return NameOf([QueryLabelName])
        End Function
        Public Shared Function [QueryLabelTextKey](ParamArray args As Object()) As String
            Return NameOf([QueryLabelTextKey])
        End Function
        Public Shared Function [QueryTypePictureBoxName](ParamArray args As Object()) As String
            Return NameOf([QueryTypePictureBoxName])
        End Function
        Public Shared Function [READ_APPLICATION_ACTIVITY_FAILED](ParamArray args As Object()) As String
            Return NameOf([READ_APPLICATION_ACTIVITY_FAILED])
        End Function
        Public Shared Function [READ_SITE_ACTIVITY_FAILED](ParamArray args As Object()) As String
            Return NameOf([READ_SITE_ACTIVITY_FAILED])
        End Function
        Public Shared Function [REPORT_FILE_PREFIX](ParamArray args As Object()) As String
            Return NameOf([REPORT_FILE_PREFIX])
        End Function
        Public Shared Function [RefreshLogMethod](ParamArray args As Object()) As String
            Return NameOf([RefreshLogMethod])
        End Function
        Public Shared Function [RemoteProfileLogName](ParamArray args As Object()) As String
            Return NameOf([RemoteProfileLogName])
        End Function
        Public Shared Function [RemoteProfileModuleName](ParamArray args As Object()) As String
            Return NameOf([RemoteProfileModuleName])
        End Function
        Public Shared Function [RemoveProfilesCaption](ParamArray args As Object()) As String
            Return NameOf([RemoveProfilesCaption])
        End Function
        Public Shared Function [RenameExistingText](ParamArray args As Object()) As String
            Return NameOf([RenameExistingText])
        End Function
        Public Shared Function [RenameFormat](ParamArray args As Object()) As String
            Return NameOf([RenameFormat])
        End Function
        Public Shared Function [RenameFormatFull](ParamArray args As Object()) As String
            Return NameOf([RenameFormatFull])
        End Function
        Public Shared Function [RenameSeparator](ParamArray args As Object()) As String
            Return NameOf([RenameSeparator])
        End Function
        Public Shared Function [RenamingPanel](ParamArray args As Object()) As String
            Return NameOf([RenamingPanel])
        End Function
        Public Shared Function [ReplacePermissionsText](ParamArray args As Object()) As String
            Return NameOf([ReplacePermissionsText])
        End Function
        Public Shared Function [ReplacementColumnName](ParamArray args As Object()) As String
            Return NameOf([ReplacementColumnName])
        End Function
        Public Shared Function [ReportLogSource](ParamArray args As Object()) As String
            Return NameOf([ReportLogSource])
        End Function
        Public Shared Function [ReservedCharacterMessage](ParamArray args As Object()) As String
            Return NameOf([ReservedCharacterMessage])
        End Function
        Public Shared Function [ReservedMarker](ParamArray args As Object()) As String
            Return NameOf([ReservedMarker])
        End Function
        Public Shared Function [ReservedMarkerAlt](ParamArray args As Object()) As String
            Return NameOf([ReservedMarkerAlt])
        End Function
        Public Shared Function [ReservedNameMessage](ParamArray args As Object()) As String
            Return NameOf([ReservedNameMessage])
        End Function
        Public Shared Function [ReservedStartMessage](ParamArray args As Object()) As String
            Return NameOf([ReservedStartMessage])
        End Function
        Public Shared Function [RowEnd](ParamArray args As Object()) As String
            Return NameOf([RowEnd])
        End Function
        Public Shared Function [RowStart](ParamArray args As Object()) As String
            Return NameOf([RowStart])
        End Function
        Public Shared Function [RtxtMetadataColumns](ParamArray args As Object()) As String
            Return NameOf([RtxtMetadataColumns])
        End Function
        Public Shared Function [RtxtSharePointColumns](ParamArray args As Object()) As String
            Return NameOf([RtxtSharePointColumns])
        End Function
        Public Shared Function [RunHtmlStatusText](ParamArray args As Object()) As String
            Return NameOf([RunHtmlStatusText])
        End Function
        Public Shared Function [RunOptionsTitle](ParamArray args As Object()) As String
            Return NameOf([RunOptionsTitle])
        End Function
        Public Shared Function [RunTaskTypePrefix](ParamArray args As Object()) As String
            Return NameOf([RunTaskTypePrefix])
        End Function
        Public Shared Function [SITE_WISE_ACTIVITIES](ParamArray args As Object()) As String
            Return NameOf([SITE_WISE_ACTIVITIES])
        End Function
        Public Shared Function [SPLibraryImageList_Image0](ParamArray args As Object()) As String
            Return NameOf([SPLibraryImageList_Image0])
        End Function
        Public Shared Function [SPLibraryImageList_Image1](ParamArray args As Object()) As String
            Return NameOf([SPLibraryImageList_Image1])
        End Function
        Public Shared Function [SPLibraryImageList_Image2](ParamArray args As Object()) As String
            Return NameOf([SPLibraryImageList_Image2])
        End Function
        Public Shared Function [SPLibraryImageList_ImageStream](ParamArray args As Object()) As String
            Return NameOf([SPLibraryImageList_ImageStream])
        End Function
        Public Shared Function [SaveDestinationError](ParamArray args As Object()) As String
            Return NameOf([SaveDestinationError])
        End Function
        Public Shared Function [ScanActivityFolderFormatString](ParamArray args As Object()) As String
            Return NameOf([ScanActivityFolderFormatString])
        End Function
        Public Shared Function [ScheduleAccountText](ParamArray args As Object()) As String
            Return NameOf([ScheduleAccountText])
        End Function
        Public Shared Function [ScheduleUserPrefix](ParamArray args As Object()) As String
            Return NameOf([ScheduleUserPrefix])
        End Function
        Public Shared Function [ScheduleUserSuffix](ParamArray args As Object()) As String
            Return NameOf([ScheduleUserSuffix])
        End Function
        Public Shared Function [SectionEnd](ParamArray args As Object()) As String
            Return NameOf([SectionEnd])
        End Function
        Public Shared Function [SectionStart](ParamArray args As Object()) As String
            Return NameOf([SectionStart])
        End Function
        Public Shared Function [SelectAllCheckBoxText](ParamArray args As Object()) As String
            Return NameOf([SelectAllCheckBoxText])
        End Function
        Public Shared Function [SelectTemplate](ParamArray args As Object()) As String
            Return NameOf([SelectTemplate])
        End Function
        Public Shared Function [SelectionLogMethod](ParamArray args As Object()) As String
            Return NameOf([SelectionLogMethod])
        End Function
        Public Shared Function [Sep1Name](ParamArray args As Object()) As String
            Return NameOf([Sep1Name])
        End Function
        Public Shared Function [Sep1Text](ParamArray args As Object()) As String
            Return NameOf([Sep1Text])
        End Function
        Public Shared Function [SeparatorLabel](ParamArray args As Object()) As String
            Return NameOf([SeparatorLabel])
        End Function
        Public Shared Function [SeparatorLine](ParamArray args As Object()) As String
            Return NameOf([SeparatorLine])
        End Function
        Public Shared Function [Seperator1Name](ParamArray args As Object()) As String
            Return NameOf([Seperator1Name])
        End Function
        Public Shared Function [ServiceSettingInitVector](ParamArray args As Object()) As String
            Return NameOf([ServiceSettingInitVector])
        End Function
        Public Shared Function [ServiceSettingPassPhrase](ParamArray args As Object()) As String
            Return NameOf([ServiceSettingPassPhrase])
        End Function
        Public Shared Function [ServiceSettingPlainText](ParamArray args As Object()) As String
            Return NameOf([ServiceSettingPlainText])
        End Function
        Public Shared Function [ServiceSettingSalt](ParamArray args As Object()) As String
            Return NameOf([ServiceSettingSalt])
        End Function
        Public Shared Function [SetColumn](ParamArray args As Object()) As String
            Return NameOf([SetColumn])
        End Function
        Public Shared Function [SetValueErrorText](ParamArray args As Object()) As String
            Return NameOf([SetValueErrorText])
        End Function
        Public Shared Function [SetValueLogTitle](ParamArray args As Object()) As String
            Return NameOf([SetValueLogTitle])
        End Function
        Public Shared Function [SharePermissionsLabel](ParamArray args As Object()) As String
            Return NameOf([SharePermissionsLabel])
        End Function
        Public Shared Function [SharePoint](ParamArray args As Object()) As String
            Return NameOf([SharePoint])
        End Function
        Public Shared Function [SharePointAuthenticationBannerForImportFile](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationBannerForImportFile])
        End Function
        Public Shared Function [SharePointAuthenticationBannerForImportMetadata](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationBannerForImportMetadata])
        End Function
        Public Shared Function [SharePointAuthenticationFormName](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationFormName])
        End Function
        Public Shared Function [SharePointAuthenticationFormText](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationFormText])
        End Function
        Public Shared Function [SharePointAuthenticationTextForImportFile](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationTextForImportFile])
        End Function
        Public Shared Function [SharePointAuthenticationTextForImportMetadata](ParamArray args As Object()) As String
            Return NameOf([SharePointAuthenticationTextForImportMetadata])
        End Function
        Public Shared Function [SharePointToolStripMenuItem](ParamArray args As Object()) As String
            Return NameOf([SharePointToolStripMenuItem])
        End Function
        Public Shared Function [SharePointURLLabelText](ParamArray args As Object()) As String
            Return NameOf([SharePointURLLabelText])
        End Function
        Public Shared Function [SharePointURLRequired](ParamArray args As Object()) As String
            Return NameOf([SharePointURLRequired])
        End Function
        Public Shared Function [SharePointURLTextBoxName](ParamArray args As Object()) As String
            Return NameOf([SharePointURLTextBoxName])
        End Function
        Public Shared Function [SheetNameLabel](ParamArray args As Object()) As String
            Return NameOf([SheetNameLabel])
        End Function
        Public Shared Function [SingleLineMarker](ParamArray args As Object()) As String
            Return NameOf([SingleLineMarker])
        End Function
        Public Shared Function [SiteAccountTitle](ParamArray args As Object()) As String
            Return NameOf([SiteAccountTitle])
        End Function
        Public Shared Function [SiteCollectionLog](ParamArray args As Object()) As String
            Return NameOf([SiteCollectionLog])
        End Function
        Public Shared Function [SiteCollectionProcess](ParamArray args As Object()) As String
            Return NameOf([SiteCollectionProcess])
        End Function
        Public Shared Function [SiteNote1](ParamArray args As Object()) As String
            Return NameOf([SiteNote1])
        End Function
        Public Shared Function [SiteNote2](ParamArray args As Object()) As String
            Return NameOf([SiteNote2])
        End Function
        Public Shared Function [SiteNote3](ParamArray args As Object()) As String
            Return NameOf([SiteNote3])
        End Function
        Public Shared Function [SiteNotesTitle](ParamArray args As Object()) As String
            Return NameOf([SiteNotesTitle])
        End Function
        Public Shared Function [SiteTaskType](ParamArray args As Object()) As String
            Return NameOf([SiteTaskType])
        End Function
        Public Shared Function [SiteUrlLabel](ParamArray args As Object()) As String
            Return NameOf([SiteUrlLabel])
        End Function
        Public Shared Function [SizeLabel](ParamArray args As Object()) As String
            Return NameOf([SizeLabel])
        End Function
        Public Shared Function [SizeUnitText](ParamArray args As Object()) As String
            Return NameOf([SizeUnitText])
        End Function
        Public Shared Function [SkipCheckedOutText](ParamArray args As Object()) As String
            Return NameOf([SkipCheckedOutText])
        End Function
        Public Shared Function [SkipExistingText](ParamArray args As Object()) As String
            Return NameOf([SkipExistingText])
        End Function
        Public Shared Function [SourceColumnHeader](ParamArray args As Object()) As String
            Return NameOf([SourceColumnHeader])
        End Function
        Public Shared Function [SourceColumnName](ParamArray args As Object()) As String
            Return NameOf([SourceColumnName])
        End Function
        Public Shared Function [SourceColumnProperty](ParamArray args As Object()) As String
            Return NameOf([SourceColumnProperty])
        End Function
        Public Shared Function [SourceCount1Attribute](ParamArray args As Object()) As String
            Return NameOf([SourceCount1Attribute])
        End Function
        Public Shared Function [SourceCount2Attribute](ParamArray args As Object()) As String
            Return NameOf([SourceCount2Attribute])
        End Function
        Public Shared Function [SourceCountLabel](ParamArray args As Object()) As String
            Return NameOf([SourceCountLabel])
        End Function
        Public Shared Function [SourceDateText](ParamArray args As Object()) As String
            Return NameOf([SourceDateText])
        End Function
        Public Shared Function [SourceDomainPrefix](ParamArray args As Object()) As String
            Return NameOf([SourceDomainPrefix])
        End Function
        Public Shared Function [SourceFileLabelCell](ParamArray args As Object()) As String
            Return NameOf([SourceFileLabelCell])
        End Function
        Public Shared Function [SourceFileTitle](ParamArray args As Object()) As String
            Return NameOf([SourceFileTitle])
        End Function
        Public Shared Function [SourceFileValueStart](ParamArray args As Object()) As String
            Return NameOf([SourceFileValueStart])
        End Function
        Public Shared Function [SourceMappingLoadCompleted](ParamArray args As Object()) As String
            Return NameOf([SourceMappingLoadCompleted])
        End Function
        Public Shared Function [SourceMissingMessage](ParamArray args As Object()) As String
            Return NameOf([SourceMissingMessage])
        End Function
        Public Shared Function [SourceOptionText](ParamArray args As Object()) As String
            Return NameOf([SourceOptionText])
        End Function
        Public Shared Function [SourceSectionEnd](ParamArray args As Object()) As String
            Return NameOf([SourceSectionEnd])
        End Function
        Public Shared Function [SourceSectionLogMethod](ParamArray args As Object()) As String
            Return NameOf([SourceSectionLogMethod])
        End Function
        Public Shared Function [SourceSectionStart](ParamArray args As Object()) As String
            Return NameOf([SourceSectionStart])
        End Function
        Public Shared Function [SourceTypeAsInDestination](ParamArray args As Object()) As String
            Return NameOf([SourceTypeAsInDestination])
        End Function
        Public Shared Function [SourceTypeCustomProperty](ParamArray args As Object()) As String
            Return NameOf([SourceTypeCustomProperty])
        End Function
        Public Shared Function [SourceTypeFileProperties](ParamArray args As Object()) As String
            Return NameOf([SourceTypeFileProperties])
        End Function
        Public Shared Function [SourceTypeFileSystem](ParamArray args As Object()) As String
            Return NameOf([SourceTypeFileSystem])
        End Function
        Public Shared Function [SourceTypeLogTitle](ParamArray args As Object()) As String
            Return NameOf([SourceTypeLogTitle])
        End Function
        Public Shared Function [SourceTypeMetadataFile](ParamArray args As Object()) As String
            Return NameOf([SourceTypeMetadataFile])
        End Function
        Public Shared Function [SourceTypeSharePointDefault](ParamArray args As Object()) As String
            Return NameOf([SourceTypeSharePointDefault])
        End Function
        Public Shared Function [SourceTypeSpecificValue](ParamArray args As Object()) As String
            Return NameOf([SourceTypeSpecificValue])
        End Function
        Public Shared Function [SourceTypeUseFunction](ParamArray args As Object()) As String
            Return NameOf([SourceTypeUseFunction])
        End Function
        Public Shared Function [SourceUserText](ParamArray args As Object()) As String
            Return NameOf([SourceUserText])
        End Function
        Public Shared Function [SpecificContentTypeText](ParamArray args As Object()) As String
            Return NameOf([SpecificContentTypeText])
        End Function
        Public Shared Function [SpecificDatePrefix](ParamArray args As Object()) As String
            Return NameOf([SpecificDatePrefix])
        End Function
        Public Shared Function [SpecificDateText](ParamArray args As Object()) As String
            Return NameOf([SpecificDateText])
        End Function
        Public Shared Function [SpecificModifierPrefix](ParamArray args As Object()) As String
            Return NameOf([SpecificModifierPrefix])
        End Function
        Public Shared Function [SpecificUserPrefix](ParamArray args As Object()) As String
            Return NameOf([SpecificUserPrefix])
        End Function
        Public Shared Function [SpecificValuePlaceholder](ParamArray args As Object()) As String
            Return NameOf([SpecificValuePlaceholder])
        End Function
        Public Shared Function [SpecificValuePrefix](ParamArray args As Object()) As String
            Return NameOf([SpecificValuePrefix])
        End Function
        Public Shared Function [SpecificValueText](ParamArray args As Object()) As String
            Return NameOf([SpecificValueText])
        End Function
        Public Shared Function [Starting](ParamArray args As Object()) As String
            Return NameOf([Starting])
        End Function
        Public Shared Function [StatusLabel](ParamArray args As Object()) As String
            Return NameOf([StatusLabel])
        End Function
        Public Shared Function [StatusProcessName](ParamArray args As Object()) As String
            Return NameOf([StatusProcessName])
        End Function
        Public Shared Function [SubfoldersLabel](ParamArray args As Object()) As String
            Return NameOf([SubfoldersLabel])
        End Function
        Public Shared Function [SuffixText](ParamArray args As Object()) As String
            Return NameOf([SuffixText])
        End Function
        Public Shared Function [SuffixWithPrefixText](ParamArray args As Object()) As String
            Return NameOf([SuffixWithPrefixText])
        End Function
        Public Shared Function [SummaryBodyEnd](ParamArray args As Object()) As String
            Return NameOf([SummaryBodyEnd])
        End Function
        Public Shared Function [SummaryBodyStart](ParamArray args As Object()) As String
            Return NameOf([SummaryBodyStart])
        End Function
        Public Shared Function [SummaryEnd](ParamArray args As Object()) As String
            Return NameOf([SummaryEnd])
        End Function
        Public Shared Function [SummaryLine](ParamArray args As Object()) As String
            Return NameOf([SummaryLine])
        End Function
        Public Shared Function [TargetLabelName](ParamArray args As Object()) As String
            Return NameOf([TargetLabelName])
        End Function
        Public Shared Function [TargetLabelText](ParamArray args As Object()) As String
            Return NameOf([TargetLabelText])
        End Function
        Public Shared Function [TargetLocationTextBoxName](ParamArray args As Object()) As String
            Return NameOf([TargetLocationTextBoxName])
        End Function
        Public Shared Function [TargetSettingsTitle](ParamArray args As Object()) As String
            Return NameOf([TargetSettingsTitle])
        End Function
        Public Shared Function [TaskAccountTitle](ParamArray args As Object()) As String
            Return NameOf([TaskAccountTitle])
        End Function
        Public Shared Function [TaskNameAttribute](ParamArray args As Object()) As String
            Return NameOf([TaskNameAttribute])
        End Function
        Public Shared Function [TaskNameSeparator](ParamArray args As Object()) As String
            Return NameOf([TaskNameSeparator])
        End Function
        Public Shared Function [TemplateFileExtension](ParamArray args As Object()) As String
            Return NameOf([TemplateFileExtension])
        End Function
        Public Shared Function [TemplateFilePrefix](ParamArray args As Object()) As String
            Return NameOf([TemplateFilePrefix])
        End Function
        Public Shared Function [TemplateFolderPrefix](ParamArray args As Object()) As String
            Return NameOf([TemplateFolderPrefix])
        End Function
        Public Shared Function [TextDefaultText](ParamArray args As Object()) As String
            Return NameOf([TextDefaultText])
        End Function
        Public Shared Function [TextMacroTemplate](ParamArray args As Object()) As String
            Return NameOf([TextMacroTemplate])
        End Function
        Public Shared Function [TextOption1](ParamArray args As Object()) As String
            Return NameOf([TextOption1])
        End Function
        Public Shared Function [TextOption2](ParamArray args As Object()) As String
            Return NameOf([TextOption2])
        End Function
        Public Shared Function [TextOption3](ParamArray args As Object()) As String
            Return NameOf([TextOption3])
        End Function
        Public Shared Function [TextOption4](ParamArray args As Object()) As String
            Return NameOf([TextOption4])
        End Function
        Public Shared Function [TheDestinationUsernameForTheSourceUsername](ParamArray args As Object()) As String
            Return NameOf([TheDestinationUsernameForTheSourceUsername])
        End Function
        Public Shared Function [TheSourceDomain](ParamArray args As Object()) As String
            Return NameOf([TheSourceDomain])
        End Function
        Public Shared Function [TheSourceDomainsForTheDestinationDomain](ParamArray args As Object()) As String
            Return NameOf([TheSourceDomainsForTheDestinationDomain])
        End Function
        Public Shared Function [TheTargetPermissionForTheSourcePermission](ParamArray args As Object()) As String
            Return NameOf([TheTargetPermissionForTheSourcePermission])
        End Function
        Public Shared Function [TheUserProfileCouldNotBeDeleted](ParamArray args As Object()) As String
            Return NameOf([TheUserProfileCouldNotBeDeleted])
        End Function
        Public Shared Function [ThisFontKey](ParamArray args As Object()) As String
            Return NameOf([ThisFontKey])
        End Function
        Public Shared Function [ThisTextKey](ParamArray args As Object()) As String
            Return NameOf([ThisTextKey])
        End Function
        Public Shared Function [TitleEnd](ParamArray args As Object()) As String
            Return NameOf([TitleEnd])
        End Function
        Public Shared Function [TitleStart](ParamArray args As Object()) As String
            Return NameOf([TitleStart])
        End Function
        Public Shared Function [TitleTextEnd](ParamArray args As Object()) As String
            Return NameOf([TitleTextEnd])
        End Function
        Public Shared Function [TitleTextStart](ParamArray args As Object()) As String
            Return NameOf([TitleTextStart])
        End Function
        Public Shared Function [TmpExtension](ParamArray args As Object()) As String
            Return NameOf([TmpExtension])
        End Function
        Public Shared Function [TotalRowLabel](ParamArray args As Object()) As String
            Return NameOf([TotalRowLabel])
        End Function
        Public Shared Function [TotalWithCALabel](ParamArray args As Object()) As String
            Return NameOf([TotalWithCALabel])
        End Function
        Public Shared Function [TxtDestinationNameName](ParamArray args As Object()) As String
            Return NameOf([TxtDestinationNameName])
        End Function
        Public Shared Function [URLTextBox_Name](ParamArray args As Object()) As String
            Return NameOf([URLTextBox_Name])
        End Function
        Public Shared Function [UnableToDeleteTheUserProfile](ParamArray args As Object()) As String
            Return NameOf([UnableToDeleteTheUserProfile])
        End Function
        Public Shared Function [UnableToLoadTheUserProfiles](ParamArray args As Object()) As String
            Return NameOf([UnableToLoadTheUserProfiles])
        End Function
        Public Shared Function [UnableToProcessRequest](ParamArray args As Object()) As String
            Return NameOf([UnableToProcessRequest])
        End Function
        Public Shared Function [UpdateViewName](ParamArray args As Object()) As String
            Return NameOf([UpdateViewName])
        End Function
        Public Shared Function [UpdatedItemsAttribute](ParamArray args As Object()) As String
            Return NameOf([UpdatedItemsAttribute])
        End Function
        Public Shared Function [UpdatingInitializeDescription](ParamArray args As Object()) As String
            Return NameOf([UpdatingInitializeDescription])
        End Function
        Public Shared Function [UseFilePropertiesRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([UseFilePropertiesRadioButtonName])
        End Function
        Public Shared Function [UseFilePropertiesRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([UseFilePropertiesRadioButtonText])
        End Function
        Public Shared Function [UseMetadataRadioButtonName](ParamArray args As Object()) As String
            Return NameOf([UseMetadataRadioButtonName])
        End Function
        Public Shared Function [UseMetadataRadioButtonText](ParamArray args As Object()) As String
            Return NameOf([UseMetadataRadioButtonText])
        End Function
        Public Shared Function [UseSharePointDefaultText](ParamArray args As Object()) As String
            Return NameOf([UseSharePointDefaultText])
        End Function
        Public Shared Function [UserCanceled](ParamArray args As Object()) As String
            Return NameOf([UserCanceled])
        End Function
        Public Shared Function [UserCanceledScan](ParamArray args As Object()) As String
            Return NameOf([UserCanceledScan])
        End Function
        Public Shared Function [UserCompletedScan](ParamArray args As Object()) As String
            Return NameOf([UserCompletedScan])
        End Function
        Public Shared Function [UserContextPanel_Name](ParamArray args As Object()) As String
            Return NameOf([UserContextPanel_Name])
        End Function
        Public Shared Function [UserFolder](ParamArray args As Object()) As String
            Return NameOf([UserFolder])
        End Function
        Public Shared Function [UserGridHeader1](ParamArray args As Object()) As String
            Return NameOf([UserGridHeader1])
        End Function
        Public Shared Function [UserGridHeader2](ParamArray args As Object()) As String
            Return NameOf([UserGridHeader2])
        End Function
        Public Shared Function [UserGroupName](ParamArray args As Object()) As String
            Return NameOf([UserGroupName])
        End Function
        Public Shared Function [UserMapping](ParamArray args As Object()) As String
            Return NameOf([UserMapping])
        End Function
        Public Shared Function [UserMappingDestinationPrefix](ParamArray args As Object()) As String
            Return NameOf([UserMappingDestinationPrefix])
        End Function
        Public Shared Function [UserMappingLabel](ParamArray args As Object()) As String
            Return NameOf([UserMappingLabel])
        End Function
        Public Shared Function [UserMappingSourcePrefix](ParamArray args As Object()) As String
            Return NameOf([UserMappingSourcePrefix])
        End Function
        Public Shared Function [UserMappingTitlePrefix](ParamArray args As Object()) As String
            Return NameOf([UserMappingTitlePrefix])
        End Function
        Public Shared Function [UserNameLabel_Name](ParamArray args As Object()) As String
            Return NameOf([UserNameLabel_Name])
        End Function
        Public Shared Function [UserNameLabel_Text](ParamArray args As Object()) As String
            Return NameOf([UserNameLabel_Text])
        End Function
        Public Shared Function [UserPanel](ParamArray args As Object()) As String
            Return NameOf([UserPanel])
        End Function
        Public Shared Function [UserPermissionFolder](ParamArray args As Object()) As String
            Return NameOf([UserPermissionFolder])
        End Function
        Public Shared Function [UserPropertyLoadError](ParamArray args As Object()) As String
            Return NameOf([UserPropertyLoadError])
        End Function
        Public Shared Function [UserUpdate](ParamArray args As Object()) As String
            Return NameOf([UserUpdate])
        End Function
        Public Shared Function [UsersTitle](ParamArray args As Object()) As String
            Return NameOf([UsersTitle])
        End Function
        Public Shared Function [VIRTUAL_SERVER_ACTIVITIES](ParamArray args As Object()) As String
            Return NameOf([VIRTUAL_SERVER_ACTIVITIES])
        End Function
        Public Shared Function [ValidateButton](ParamArray args As Object()) As String
            Return NameOf([ValidateButton])
        End Function
        Public Shared Function [ValidateOnlyLabel](ParamArray args As Object()) As String
            Return NameOf([ValidateOnlyLabel])
        End Function
        Public Shared Function [ValidateOnlyNo](ParamArray args As Object()) As String
            Return NameOf([ValidateOnlyNo])
        End Function
        Public Shared Function [ValidateOnlyYes](ParamArray args As Object()) As String
            Return NameOf([ValidateOnlyYes])
        End Function
        Public Shared Function [ValidatingUserInput](ParamArray args As Object()) As String
            Return NameOf([ValidatingUserInput])
        End Function
        Public Shared Function [ValidationCaption](ParamArray args As Object()) As String
            Return NameOf([ValidationCaption])
        End Function
        Public Shared Function [ValidationErrorCode](ParamArray args As Object()) As String
            Return NameOf([ValidationErrorCode])
        End Function
        Public Shared Function [ValidationLogTitle](ParamArray args As Object()) As String
            Return NameOf([ValidationLogTitle])
        End Function
        Public Shared Function [ValueCellEnd](ParamArray args As Object()) As String
            Return NameOf([ValueCellEnd])
        End Function
        Public Shared Function [ValueOptionText](ParamArray args As Object()) As String
            Return NameOf([ValueOptionText])
        End Function
        Public Shared Function [ValueSuffix](ParamArray args As Object()) As String
            Return NameOf([ValueSuffix])
        End Function
        Public Shared Function [Warning](ParamArray args As Object()) As String
            Return NameOf([Warning])
        End Function
        Public Shared Function [WindowsAuthentication](ParamArray args As Object()) As String
            Return NameOf([WindowsAuthentication])
        End Function
        Public Shared Function [WithCAAttribute](ParamArray args As Object()) As String
            Return NameOf([WithCAAttribute])
        End Function
        Public Shared Function [WithCALabel](ParamArray args As Object()) As String
            Return NameOf([WithCALabel])
        End Function
        Public Shared Function [WithCNAttribute](ParamArray args As Object()) As String
            Return NameOf([WithCNAttribute])
        End Function
        Public Shared Function [WithCNLabel](ParamArray args As Object()) As String
            Return NameOf([WithCNLabel])
        End Function
        Public Shared Function [YesNoChoice1](ParamArray args As Object()) As String
            Return NameOf([YesNoChoice1])
        End Function
        Public Shared Function [YesNoChoice2](ParamArray args As Object()) As String
            Return NameOf([YesNoChoice2])
        End Function
        Public Shared Function [YesNoChoice3](ParamArray args As Object()) As String
            Return NameOf([YesNoChoice3])
        End Function
        Public Shared Function [YesNoChoice4](ParamArray args As Object()) As String
            Return NameOf([YesNoChoice4])
        End Function
        Public Shared Function [YesNoChoice5](ParamArray args As Object()) As String
            Return NameOf([YesNoChoice5])
        End Function
        Public Shared Function [YesNoDefaultText](ParamArray args As Object()) As String
            Return NameOf([YesNoDefaultText])
        End Function
        Public Shared Function [YesText](ParamArray args As Object()) As String
            Return NameOf([YesText])
        End Function
        Public Shared Function [btnConnect_Name](ParamArray args As Object()) As String
            Return NameOf([btnConnect_Name])
        End Function
        Public Shared Function [btnConnect_Text](ParamArray args As Object()) As String
            Return NameOf([btnConnect_Text])
        End Function
        Public Shared Function [btnManageTemplates](ParamArray args As Object()) As String
            Return NameOf([btnManageTemplates])
        End Function
        Public Shared Function [btnManageTemplatesText](ParamArray args As Object()) As String
            Return NameOf([btnManageTemplatesText])
        End Function
        Public Shared Function [cboDomainMapping](ParamArray args As Object()) As String
            Return NameOf([cboDomainMapping])
        End Function
        Public Shared Function [cboFileOptions](ParamArray args As Object()) As String
            Return NameOf([cboFileOptions])
        End Function
        Public Shared Function [cboFolderOptions](ParamArray args As Object()) As String
            Return NameOf([cboFolderOptions])
        End Function
        Public Shared Function [cboNone](ParamArray args As Object()) As String
            Return NameOf([cboNone])
        End Function
        Public Shared Function [cboPermissionMapping](ParamArray args As Object()) As String
            Return NameOf([cboPermissionMapping])
        End Function
        Public Shared Function [cboUserMapping](ParamArray args As Object()) As String
            Return NameOf([cboUserMapping])
        End Function
        Public Shared Function [cbocolumnMapping](ParamArray args As Object()) As String
            Return NameOf([cbocolumnMapping])
        End Function
        Public Shared Function [cms](ParamArray args As Object()) As String
            Return NameOf([cms])
        End Function
        Public Shared Function [cmt](ParamArray args As Object()) As String
            Return NameOf([cmt])
        End Function
        Public Shared Function [cmu](ParamArray args As Object()) As String
            Return NameOf([cmu])
        End Function
        Public Shared Function [cmv](ParamArray args As Object()) As String
            Return NameOf([cmv])
        End Function
        Public Shared Function [cmw](ParamArray args As Object()) As String
            Return NameOf([cmw])
        End Function
        Public Shared Function [cnm](ParamArray args As Object()) As String
            Return NameOf([cnm])
        End Function
        Public Shared Function [cnn](ParamArray args As Object()) As String
            Return NameOf([cnn])
        End Function
        Public Shared Function [cno](ParamArray args As Object()) As String
            Return NameOf([cno])
        End Function
        Public Shared Function [columnMapping](ParamArray args As Object()) As String
            Return NameOf([columnMapping])
        End Function
        Public Shared Function [cop](ParamArray args As Object()) As String
            Return NameOf([cop])
        End Function
        Public Shared Function [cos](ParamArray args As Object()) As String
            Return NameOf([cos])
        End Function
        Public Shared Function [cpg](ParamArray args As Object()) As String
            Return NameOf([cpg])
        End Function
        Public Shared Function [cre](ParamArray args As Object()) As String
            Return NameOf([cre])
        End Function
        Public Shared Function [csa](ParamArray args As Object()) As String
            Return NameOf([csa])
        End Function
        Public Shared Function [csd](ParamArray args As Object()) As String
            Return NameOf([csd])
        End Function
        Public Shared Function [csq](ParamArray args As Object()) As String
            Return NameOf([csq])
        End Function
        Public Shared Function [ctd](ParamArray args As Object()) As String
            Return NameOf([ctd])
        End Function
        Public Shared Function [ctf](ParamArray args As Object()) As String
            Return NameOf([ctf])
        End Function
        Public Shared Function [ctg](ParamArray args As Object()) As String
            Return NameOf([ctg])
        End Function
        Public Shared Function [cth](ParamArray args As Object()) As String
            Return NameOf([cth])
        End Function
        Public Shared Function [ctj](ParamArray args As Object()) As String
            Return NameOf([ctj])
        End Function
        Public Shared Function [ctt](ParamArray args As Object()) As String
            Return NameOf([ctt])
        End Function
        Public Shared Function [ctv](ParamArray args As Object()) As String
            Return NameOf([ctv])
        End Function
        Public Shared Function [cua](ParamArray args As Object()) As String
            Return NameOf([cua])
        End Function
        Public Shared Function [cub](ParamArray args As Object()) As String
            Return NameOf([cub])
        End Function
        Public Shared Function [cuc](ParamArray args As Object()) As String
            Return NameOf([cuc])
        End Function
        Public Shared Function [cud](ParamArray args As Object()) As String
            Return NameOf([cud])
        End Function
        Public Shared Function [cug](ParamArray args As Object()) As String
            Return NameOf([cug])
        End Function
        Public Shared Function [cuh](ParamArray args As Object()) As String
            Return NameOf([cuh])
        End Function
        Public Shared Function [cul](ParamArray args As Object()) As String
            Return NameOf([cul])
        End Function
        Public Shared Function [cup](ParamArray args As Object()) As String
            Return NameOf([cup])
        End Function
        Public Shared Function [cut](ParamArray args As Object()) As String
            Return NameOf([cut])
        End Function
        Public Shared Function [cuy](ParamArray args As Object()) As String
            Return NameOf([cuy])
        End Function
        Public Shared Function [cwf](ParamArray args As Object()) As String
            Return NameOf([cwf])
        End Function
        Public Shared Function [cwz](ParamArray args As Object()) As String
            Return NameOf([cwz])
        End Function
        Public Shared Function [cxa](ParamArray args As Object()) As String
            Return NameOf([cxa])
        End Function
        Public Shared Function [cxb](ParamArray args As Object()) As String
            Return NameOf([cxb])
        End Function
        Public Shared Function [cxc](ParamArray args As Object()) As String
            Return NameOf([cxc])
        End Function
        Public Shared Function [cxd](ParamArray args As Object()) As String
            Return NameOf([cxd])
        End Function
        Public Shared Function [cxe](ParamArray args As Object()) As String
            Return NameOf([cxe])
        End Function
        Public Shared Function [cxf](ParamArray args As Object()) As String
            Return NameOf([cxf])
        End Function
        Public Shared Function [cxg](ParamArray args As Object()) As String
            Return NameOf([cxg])
        End Function
        Public Shared Function [cxh](ParamArray args As Object()) As String
            Return NameOf([cxh])
        End Function
        Public Shared Function [cxi](ParamArray args As Object()) As String
            Return NameOf([cxi])
        End Function
        Public Shared Function [cxj](ParamArray args As Object()) As String
            Return NameOf([cxj])
        End Function
        Public Shared Function [cxk](ParamArray args As Object()) As String
            Return NameOf([cxk])
        End Function
        Public Shared Function [cxl](ParamArray args As Object()) As String
            Return NameOf([cxl])
        End Function
        Public Shared Function [cxm](ParamArray args As Object()) As String
            Return NameOf([cxm])
        End Function
        Public Shared Function [cxn](ParamArray args As Object()) As String
            Return NameOf([cxn])
        End Function
        Public Shared Function [cxo](ParamArray args As Object()) As String
            Return NameOf([cxo])
        End Function
        Public Shared Function [cxp](ParamArray args As Object()) As String
            Return NameOf([cxp])
        End Function
        Public Shared Function [cxq](ParamArray args As Object()) As String
            Return NameOf([cxq])
        End Function
        Public Shared Function [cxr](ParamArray args As Object()) As String
            Return NameOf([cxr])
        End Function
        Public Shared Function [cxs](ParamArray args As Object()) As String
            Return NameOf([cxs])
        End Function
        Public Shared Function [cxt](ParamArray args As Object()) As String
            Return NameOf([cxt])
        End Function
        Public Shared Function [cxu](ParamArray args As Object()) As String
            Return NameOf([cxu])
        End Function
        Public Shared Function [cxv](ParamArray args As Object()) As String
            Return NameOf([cxv])
        End Function
        Public Shared Function [cxw](ParamArray args As Object()) As String
            Return NameOf([cxw])
        End Function
        Public Shared Function [cxx](ParamArray args As Object()) As String
            Return NameOf([cxx])
        End Function
        Public Shared Function [cxy](ParamArray args As Object()) As String
            Return NameOf([cxy])
        End Function
        Public Shared Function [cxz](ParamArray args As Object()) As String
            Return NameOf([cxz])
        End Function
        Public Shared Function [cya](ParamArray args As Object()) As String
            Return NameOf([cya])
        End Function
        Public Shared Function [cyb](ParamArray args As Object()) As String
            Return NameOf([cyb])
        End Function
        Public Shared Function [cyc](ParamArray args As Object()) As String
            Return NameOf([cyc])
        End Function
        Public Shared Function [cyd](ParamArray args As Object()) As String
            Return NameOf([cyd])
        End Function
        Public Shared Function [cye](ParamArray args As Object()) As String
            Return NameOf([cye])
        End Function
        Public Shared Function [cyf](ParamArray args As Object()) As String
            Return NameOf([cyf])
        End Function
        Public Shared Function [cyg](ParamArray args As Object()) As String
            Return NameOf([cyg])
        End Function
        Public Shared Function [cyh](ParamArray args As Object()) As String
            Return NameOf([cyh])
        End Function
        Public Shared Function [cyi](ParamArray args As Object()) As String
            Return NameOf([cyi])
        End Function
        Public Shared Function [cyj](ParamArray args As Object()) As String
            Return NameOf([cyj])
        End Function
        Public Shared Function [cyk](ParamArray args As Object()) As String
            Return NameOf([cyk])
        End Function
        Public Shared Function [cyt](ParamArray args As Object()) As String
            Return NameOf([cyt])
        End Function
        Public Shared Function [czl](ParamArray args As Object()) As String
            Return NameOf([czl])
        End Function
        Public Shared Function [dac](ParamArray args As Object()) As String
            Return NameOf([dac])
        End Function
        Public Shared Function [dae](ParamArray args As Object()) As String
            Return NameOf([dae])
        End Function
        Public Shared Function [dah](ParamArray args As Object()) As String
            Return NameOf([dah])
        End Function
        Public Shared Function [daj](ParamArray args As Object()) As String
            Return NameOf([daj])
        End Function
        Public Shared Function [day](ParamArray args As Object()) As String
            Return NameOf([day])
        End Function
        Public Shared Function [dbq](ParamArray args As Object()) As String
            Return NameOf([dbq])
        End Function
        Public Shared Function [dbu](ParamArray args As Object()) As String
            Return NameOf([dbu])
        End Function
        Public Shared Function [dcc](ParamArray args As Object()) As String
            Return NameOf([dcc])
        End Function
        Public Shared Function [dch](ParamArray args As Object()) As String
            Return NameOf([dch])
        End Function
        Public Shared Function [dcl](ParamArray args As Object()) As String
            Return NameOf([dcl])
        End Function
        Public Shared Function [dcm](ParamArray args As Object()) As String
            Return NameOf([dcm])
        End Function
        Public Shared Function [dcw](ParamArray args As Object()) As String
            Return NameOf([dcw])
        End Function
        Public Shared Function [dcy](ParamArray args As Object()) As String
            Return NameOf([dcy])
        End Function
        Public Shared Function [dda](ParamArray args As Object()) As String
            Return NameOf([dda])
        End Function
        Public Shared Function [dde](ParamArray args As Object()) As String
            Return NameOf([dde])
        End Function
        Public Shared Function [ddg](ParamArray args As Object()) As String
            Return NameOf([ddg])
        End Function
        Public Shared Function [ddi](ParamArray args As Object()) As String
            Return NameOf([ddi])
        End Function
        Public Shared Function [ddt](ParamArray args As Object()) As String
            Return NameOf([ddt])
        End Function
        Public Shared Function [ddu](ParamArray args As Object()) As String
            Return NameOf([ddu])
        End Function
        Public Shared Function [ddv](ParamArray args As Object()) As String
            Return NameOf([ddv])
        End Function
        Public Shared Function [ddw](ParamArray args As Object()) As String
            Return NameOf([ddw])
        End Function
        Public Shared Function [ddx](ParamArray args As Object()) As String
            Return NameOf([ddx])
        End Function
        Public Shared Function [ddy](ParamArray args As Object()) As String
            Return NameOf([ddy])
        End Function
        Public Shared Function [ddz](ParamArray args As Object()) As String
            Return NameOf([ddz])
        End Function
        Public Shared Function [deb](ParamArray args As Object()) As String
            Return NameOf([deb])
        End Function
        Public Shared Function [dec](ParamArray args As Object()) As String
            Return NameOf([dec])
        End Function
        Public Shared Function [ded](ParamArray args As Object()) As String
            Return NameOf([ded])
        End Function
        Public Shared Function [dee](ParamArray args As Object()) As String
            Return NameOf([dee])
        End Function
        Public Shared Function [def](ParamArray args As Object()) As String
            Return NameOf([def])
        End Function
        Public Shared Function [deg](ParamArray args As Object()) As String
            Return NameOf([deg])
        End Function
        Public Shared Function [deh](ParamArray args As Object()) As String
            Return NameOf([deh])
        End Function
        Public Shared Function [dei](ParamArray args As Object()) As String
            Return NameOf([dei])
        End Function
        Public Shared Function [dej](ParamArray args As Object()) As String
            Return NameOf([dej])
        End Function
        Public Shared Function [dek](ParamArray args As Object()) As String
            Return NameOf([dek])
        End Function
        Public Shared Function [del](ParamArray args As Object()) As String
            Return NameOf([del])
        End Function
        Public Shared Function [dem](ParamArray args As Object()) As String
            Return NameOf([dem])
        End Function
        Public Shared Function [den](ParamArray args As Object()) As String
            Return NameOf([den])
        End Function
        Public Shared Function [deo](ParamArray args As Object()) As String
            Return NameOf([deo])
        End Function
        Public Shared Function [dep](ParamArray args As Object()) As String
            Return NameOf([dep])
        End Function
        Public Shared Function [deq](ParamArray args As Object()) As String
            Return NameOf([deq])
        End Function
        Public Shared Function [der](ParamArray args As Object()) As String
            Return NameOf([der])
        End Function
        Public Shared Function [des](ParamArray args As Object()) As String
            Return NameOf([des])
        End Function
        Public Shared Function [det](ParamArray args As Object()) As String
            Return NameOf([det])
        End Function
        Public Shared Function [deu](ParamArray args As Object()) As String
            Return NameOf([deu])
        End Function
        Public Shared Function [dev](ParamArray args As Object()) As String
            Return NameOf([dev])
        End Function
        Public Shared Function [dew](ParamArray args As Object()) As String
            Return NameOf([dew])
        End Function
        Public Shared Function [dex](ParamArray args As Object()) As String
            Return NameOf([dex])
        End Function
        Public Shared Function [dey](ParamArray args As Object()) As String
            Return NameOf([dey])
        End Function
        Public Shared Function [dez](ParamArray args As Object()) As String
            Return NameOf([dez])
        End Function
        Public Shared Function [dfa](ParamArray args As Object()) As String
            Return NameOf([dfa])
        End Function
        Public Shared Function [dfb](ParamArray args As Object()) As String
            Return NameOf([dfb])
        End Function
        Public Shared Function [dfc](ParamArray args As Object()) As String
            Return NameOf([dfc])
        End Function
        Public Shared Function [dfd](ParamArray args As Object()) As String
            Return NameOf([dfd])
        End Function
        Public Shared Function [dfe](ParamArray args As Object()) As String
            Return NameOf([dfe])
        End Function
        Public Shared Function [dff](ParamArray args As Object()) As String
            Return NameOf([dff])
        End Function
        Public Shared Function [dfg](ParamArray args As Object()) As String
            Return NameOf([dfg])
        End Function
        Public Shared Function [dfh](ParamArray args As Object()) As String
            Return NameOf([dfh])
        End Function
        Public Shared Function [dfi](ParamArray args As Object()) As String
            Return NameOf([dfi])
        End Function
        Public Shared Function [dfj](ParamArray args As Object()) As String
            Return NameOf([dfj])
        End Function
        Public Shared Function [dfk](ParamArray args As Object()) As String
            Return NameOf([dfk])
        End Function
        Public Shared Function [dfm](ParamArray args As Object()) As String
            Return NameOf([dfm])
        End Function
        Public Shared Function [dfn](ParamArray args As Object()) As String
            Return NameOf([dfn])
        End Function
        Public Shared Function [dfp](ParamArray args As Object()) As String
            Return NameOf([dfp])
        End Function
        Public Shared Function [dfq](ParamArray args As Object()) As String
            Return NameOf([dfq])
        End Function
        Public Shared Function [dfr](ParamArray args As Object()) As String
            Return NameOf([dfr])
        End Function
        Public Shared Function [dfs](ParamArray args As Object()) As String
            Return NameOf([dfs])
        End Function
        Public Shared Function [dft](ParamArray args As Object()) As String
            Return NameOf([dft])
        End Function
        Public Shared Function [dfu](ParamArray args As Object()) As String
            Return NameOf([dfu])
        End Function
        Public Shared Function [dfx](ParamArray args As Object()) As String
            Return NameOf([dfx])
        End Function
        Public Shared Function [dfy](ParamArray args As Object()) As String
            Return NameOf([dfy])
        End Function
        Public Shared Function [dfz](ParamArray args As Object()) As String
            Return NameOf([dfz])
        End Function
        Public Shared Function [dga](ParamArray args As Object()) As String
            Return NameOf([dga])
        End Function
        Public Shared Function [dgb](ParamArray args As Object()) As String
            Return NameOf([dgb])
        End Function
        Public Shared Function [dgc](ParamArray args As Object()) As String
            Return NameOf([dgc])
        End Function
        Public Shared Function [dgd](ParamArray args As Object()) As String
            Return NameOf([dgd])
        End Function
        Public Shared Function [dge](ParamArray args As Object()) As String
            Return NameOf([dge])
        End Function
        Public Shared Function [dgf](ParamArray args As Object()) As String
            Return NameOf([dgf])
        End Function
        Public Shared Function [dgg](ParamArray args As Object()) As String
            Return NameOf([dgg])
        End Function
        Public Shared Function [dgh](ParamArray args As Object()) As String
            Return NameOf([dgh])
        End Function
        Public Shared Function [dgi](ParamArray args As Object()) As String
            Return NameOf([dgi])
        End Function
        Public Shared Function [dgj](ParamArray args As Object()) As String
            Return NameOf([dgj])
        End Function
        Public Shared Function [dgk](ParamArray args As Object()) As String
            Return NameOf([dgk])
        End Function
        Public Shared Function [dgl](ParamArray args As Object()) As String
            Return NameOf([dgl])
        End Function
        Public Shared Function [dgm](ParamArray args As Object()) As String
            Return NameOf([dgm])
        End Function
        Public Shared Function [dgn](ParamArray args As Object()) As String
            Return NameOf([dgn])
        End Function
        Public Shared Function [dgo](ParamArray args As Object()) As String
            Return NameOf([dgo])
        End Function
        Public Shared Function [dgp](ParamArray args As Object()) As String
            Return NameOf([dgp])
        End Function
        Public Shared Function [dgq](ParamArray args As Object()) As String
            Return NameOf([dgq])
        End Function
        Public Shared Function [dgr](ParamArray args As Object()) As String
            Return NameOf([dgr])
        End Function
        Public Shared Function [dgs](ParamArray args As Object()) As String
            Return NameOf([dgs])
        End Function
        Public Shared Function [dgt](ParamArray args As Object()) As String
            Return NameOf([dgt])
        End Function
        Public Shared Function [dgu](ParamArray args As Object()) As String
            Return NameOf([dgu])
        End Function
        Public Shared Function [dgv](ParamArray args As Object()) As String
            Return NameOf([dgv])
        End Function
        Public Shared Function [dgw](ParamArray args As Object()) As String
            Return NameOf([dgw])
        End Function
        Public Shared Function [dgx](ParamArray args As Object()) As String
            Return NameOf([dgx])
        End Function
        Public Shared Function [dgy](ParamArray args As Object()) As String
            Return NameOf([dgy])
        End Function
        Public Shared Function [dgz](ParamArray args As Object()) As String
            Return NameOf([dgz])
        End Function
        Public Shared Function [dha](ParamArray args As Object()) As String
            Return NameOf([dha])
        End Function
        Public Shared Function [dhb](ParamArray args As Object()) As String
            Return NameOf([dhb])
        End Function
        Public Shared Function [dhc](ParamArray args As Object()) As String
            Return NameOf([dhc])
        End Function
        Public Shared Function [dhd](ParamArray args As Object()) As String
            Return NameOf([dhd])
        End Function
        Public Shared Function [dhe](ParamArray args As Object()) As String
            Return NameOf([dhe])
        End Function
        Public Shared Function [dhf](ParamArray args As Object()) As String
            Return NameOf([dhf])
        End Function
        Public Shared Function [dhg](ParamArray args As Object()) As String
            Return NameOf([dhg])
        End Function
        Public Shared Function [dhh](ParamArray args As Object()) As String
            Return NameOf([dhh])
        End Function
        Public Shared Function [dhi](ParamArray args As Object()) As String
            Return NameOf([dhi])
        End Function
        Public Shared Function [dhj](ParamArray args As Object()) As String
            Return NameOf([dhj])
        End Function
        Public Shared Function [dhk](ParamArray args As Object()) As String
            Return NameOf([dhk])
        End Function
        Public Shared Function [dhl](ParamArray args As Object()) As String
            Return NameOf([dhl])
        End Function
        Public Shared Function [dhm](ParamArray args As Object()) As String
            Return NameOf([dhm])
        End Function
        Public Shared Function [dhn](ParamArray args As Object()) As String
            Return NameOf([dhn])
        End Function
        Public Shared Function [dho](ParamArray args As Object()) As String
            Return NameOf([dho])
        End Function
        Public Shared Function [dhp](ParamArray args As Object()) As String
            Return NameOf([dhp])
        End Function
        Public Shared Function [dhq](ParamArray args As Object()) As String
            Return NameOf([dhq])
        End Function
        Public Shared Function [dhr](ParamArray args As Object()) As String
            Return NameOf([dhr])
        End Function
        Public Shared Function [dhs](ParamArray args As Object()) As String
            Return NameOf([dhs])
        End Function
        Public Shared Function [dht](ParamArray args As Object()) As String
            Return NameOf([dht])
        End Function
        Public Shared Function [dhu](ParamArray args As Object()) As String
            Return NameOf([dhu])
        End Function
        Public Shared Function [dhv](ParamArray args As Object()) As String
            Return NameOf([dhv])
        End Function
        Public Shared Function [dhw](ParamArray args As Object()) As String
            Return NameOf([dhw])
        End Function
        Public Shared Function [dhx](ParamArray args As Object()) As String
            Return NameOf([dhx])
        End Function
        Public Shared Function [dhy](ParamArray args As Object()) As String
            Return NameOf([dhy])
        End Function
        Public Shared Function [dhz](ParamArray args As Object()) As String
            Return NameOf([dhz])
        End Function
        Public Shared Function [dia](ParamArray args As Object()) As String
            Return NameOf([dia])
        End Function
        Public Shared Function [dib](ParamArray args As Object()) As String
            Return NameOf([dib])
        End Function
        Public Shared Function [dic](ParamArray args As Object()) As String
            Return NameOf([dic])
        End Function
        Public Shared Function [did](ParamArray args As Object()) As String
            Return NameOf([did])
        End Function
        Public Shared Function [die](ParamArray args As Object()) As String
            Return NameOf([die])
        End Function
        Public Shared Function [dif](ParamArray args As Object()) As String
            Return NameOf([dif])
        End Function
        Public Shared Function [dig](ParamArray args As Object()) As String
            Return NameOf([dig])
        End Function
        Public Shared Function [dih](ParamArray args As Object()) As String
            Return NameOf([dih])
        End Function
        Public Shared Function [dii](ParamArray args As Object()) As String
            Return NameOf([dii])
        End Function
        Public Shared Function [dij](ParamArray args As Object()) As String
            Return NameOf([dij])
        End Function
        Public Shared Function [dik](ParamArray args As Object()) As String
            Return NameOf([dik])
        End Function
        Public Shared Function [dil](ParamArray args As Object()) As String
            Return NameOf([dil])
        End Function
        Public Shared Function [dim](ParamArray args As Object()) As String
            Return NameOf([dim])
        End Function
        Public Shared Function [din](ParamArray args As Object()) As String
            Return NameOf([din])
        End Function
        Public Shared Function [dio](ParamArray args As Object()) As String
            Return NameOf([dio])
        End Function
        Public Shared Function [dip](ParamArray args As Object()) As String
            Return NameOf([dip])
        End Function
        Public Shared Function [diq](ParamArray args As Object()) As String
            Return NameOf([diq])
        End Function
        Public Shared Function [dir](ParamArray args As Object()) As String
            Return NameOf([dir])
        End Function
        Public Shared Function [dis](ParamArray args As Object()) As String
            Return NameOf([dis])
        End Function
        Public Shared Function [dit](ParamArray args As Object()) As String
            Return NameOf([dit])
        End Function
        Public Shared Function [diu](ParamArray args As Object()) As String
            Return NameOf([diu])
        End Function
        Public Shared Function [div](ParamArray args As Object()) As String
            Return NameOf([div])
        End Function
        Public Shared Function [diw](ParamArray args As Object()) As String
            Return NameOf([diw])
        End Function
        Public Shared Function [dix](ParamArray args As Object()) As String
            Return NameOf([dix])
        End Function
        Public Shared Function [diy](ParamArray args As Object()) As String
            Return NameOf([diy])
        End Function
        Public Shared Function [diz](ParamArray args As Object()) As String
            Return NameOf([diz])
        End Function
        Public Shared Function [dja](ParamArray args As Object()) As String
            Return NameOf([dja])
        End Function
        Public Shared Function [djb](ParamArray args As Object()) As String
            Return NameOf([djb])
        End Function
        Public Shared Function [djc](ParamArray args As Object()) As String
            Return NameOf([djc])
        End Function
        Public Shared Function [djd](ParamArray args As Object()) As String
            Return NameOf([djd])
        End Function
        Public Shared Function [dje](ParamArray args As Object()) As String
            Return NameOf([dje])
        End Function
        Public Shared Function [djf](ParamArray args As Object()) As String
            Return NameOf([djf])
        End Function
        Public Shared Function [djg](ParamArray args As Object()) As String
            Return NameOf([djg])
        End Function
        Public Shared Function [djh](ParamArray args As Object()) As String
            Return NameOf([djh])
        End Function
        Public Shared Function [dji](ParamArray args As Object()) As String
            Return NameOf([dji])
        End Function
        Public Shared Function [djj](ParamArray args As Object()) As String
            Return NameOf([djj])
        End Function
        Public Shared Function [djk](ParamArray args As Object()) As String
            Return NameOf([djk])
        End Function
        Public Shared Function [djl](ParamArray args As Object()) As String
            Return NameOf([djl])
        End Function
        Public Shared Function [djm](ParamArray args As Object()) As String
            Return NameOf([djm])
        End Function
        Public Shared Function [djn](ParamArray args As Object()) As String
            Return NameOf([djn])
        End Function
        Public Shared Function [djo](ParamArray args As Object()) As String
            Return NameOf([djo])
        End Function
        Public Shared Function [djp](ParamArray args As Object()) As String
            Return NameOf([djp])
        End Function
        Public Shared Function [djq](ParamArray args As Object()) As String
            Return NameOf([djq])
        End Function
        Public Shared Function [djr](ParamArray args As Object()) As String
            Return NameOf([djr])
        End Function
        Public Shared Function [djs](ParamArray args As Object()) As String
            Return NameOf([djs])
        End Function
        Public Shared Function [djt](ParamArray args As Object()) As String
            Return NameOf([djt])
        End Function
        Public Shared Function [dju](ParamArray args As Object()) As String
            Return NameOf([dju])
        End Function
        Public Shared Function [djv](ParamArray args As Object()) As String
            Return NameOf([djv])
        End Function
        Public Shared Function [djw](ParamArray args As Object()) As String
            Return NameOf([djw])
        End Function
        Public Shared Function [djx](ParamArray args As Object()) As String
            Return NameOf([djx])
        End Function
        Public Shared Function [djy](ParamArray args As Object()) As String
            Return NameOf([djy])
        End Function
        Public Shared Function [djz](ParamArray args As Object()) As String
            Return NameOf([djz])
        End Function
        Public Shared Function [dka](ParamArray args As Object()) As String
            Return NameOf([dka])
        End Function
        Public Shared Function [dkb](ParamArray args As Object()) As String
            Return NameOf([dkb])
        End Function
        Public Shared Function [dkc](ParamArray args As Object()) As String
            Return NameOf([dkc])
        End Function
        Public Shared Function [dkd](ParamArray args As Object()) As String
            Return NameOf([dkd])
        End Function
        Public Shared Function [dke](ParamArray args As Object()) As String
            Return NameOf([dke])
        End Function
        Public Shared Function [dkf](ParamArray args As Object()) As String
            Return NameOf([dkf])
        End Function
        Public Shared Function [dkg](ParamArray args As Object()) As String
            Return NameOf([dkg])
        End Function
        Public Shared Function [dkj](ParamArray args As Object()) As String
            Return NameOf([dkj])
        End Function
        Public Shared Function [dkk](ParamArray args As Object()) As String
            Return NameOf([dkk])
        End Function
        Public Shared Function [dkl](ParamArray args As Object()) As String
            Return NameOf([dkl])
        End Function
        Public Shared Function [dkm](ParamArray args As Object()) As String
            Return NameOf([dkm])
        End Function
        Public Shared Function [dkn](ParamArray args As Object()) As String
            Return NameOf([dkn])
        End Function
        Public Shared Function [dko](ParamArray args As Object()) As String
            Return NameOf([dko])
        End Function
        Public Shared Function [dkp](ParamArray args As Object()) As String
            Return NameOf([dkp])
        End Function
        Public Shared Function [dkq](ParamArray args As Object()) As String
            Return NameOf([dkq])
        End Function
        Public Shared Function [dkr](ParamArray args As Object()) As String
            Return NameOf([dkr])
        End Function
        Public Shared Function [dks](ParamArray args As Object()) As String
            Return NameOf([dks])
        End Function
        Public Shared Function [dku](ParamArray args As Object()) As String
            Return NameOf([dku])
        End Function
        Public Shared Function [dkv](ParamArray args As Object()) As String
            Return NameOf([dkv])
        End Function
        Public Shared Function [dlh](ParamArray args As Object()) As String
            Return NameOf([dlh])
        End Function
        Public Shared Function [dlj](ParamArray args As Object()) As String
            Return NameOf([dlj])
        End Function
        Public Shared Function [dlk](ParamArray args As Object()) As String
            Return NameOf([dlk])
        End Function
        Public Shared Function [dll](ParamArray args As Object()) As String
            Return NameOf([dll])
        End Function
        Public Shared Function [dlm](ParamArray args As Object()) As String
            Return NameOf([dlm])
        End Function
        Public Shared Function [dln](ParamArray args As Object()) As String
            Return NameOf([dln])
        End Function
        Public Shared Function [dlo](ParamArray args As Object()) As String
            Return NameOf([dlo])
        End Function
        Public Shared Function [dlp](ParamArray args As Object()) As String
            Return NameOf([dlp])
        End Function
        Public Shared Function [dlq](ParamArray args As Object()) As String
            Return NameOf([dlq])
        End Function
        Public Shared Function [dlr](ParamArray args As Object()) As String
            Return NameOf([dlr])
        End Function
        Public Shared Function [dls](ParamArray args As Object()) As String
            Return NameOf([dls])
        End Function
        Public Shared Function [dlu](ParamArray args As Object()) As String
            Return NameOf([dlu])
        End Function
        Public Shared Function [dlv](ParamArray args As Object()) As String
            Return NameOf([dlv])
        End Function
        Public Shared Function [dlz](ParamArray args As Object()) As String
            Return NameOf([dlz])
        End Function
        Public Shared Function [dmg](ParamArray args As Object()) As String
            Return NameOf([dmg])
        End Function
        Public Shared Function [dmk](ParamArray args As Object()) As String
            Return NameOf([dmk])
        End Function
        Public Shared Function [dnd](ParamArray args As Object()) As String
            Return NameOf([dnd])
        End Function
        Public Shared Function [dnk](ParamArray args As Object()) As String
            Return NameOf([dnk])
        End Function
        Public Shared Function [dnl](ParamArray args As Object()) As String
            Return NameOf([dnl])
        End Function
        Public Shared Function [dnm](ParamArray args As Object()) As String
            Return NameOf([dnm])
        End Function
        Public Shared Function [dnn](ParamArray args As Object()) As String
            Return NameOf([dnn])
        End Function
        Public Shared Function [doh](ParamArray args As Object()) As String
            Return NameOf([doh])
        End Function
        Public Shared Function [dpk](ParamArray args As Object()) As String
            Return NameOf([dpk])
        End Function
        Public Shared Function [dpm](ParamArray args As Object()) As String
            Return NameOf([dpm])
        End Function
        Public Shared Function [dpq](ParamArray args As Object()) As String
            Return NameOf([dpq])
        End Function
        Public Shared Function [dps](ParamArray args As Object()) As String
            Return NameOf([dps])
        End Function
        Public Shared Function [dpu](ParamArray args As Object()) As String
            Return NameOf([dpu])
        End Function
        Public Shared Function [dpx](ParamArray args As Object()) As String
            Return NameOf([dpx])
        End Function
        Public Shared Function [dpy](ParamArray args As Object()) As String
            Return NameOf([dpy])
        End Function
        Public Shared Function [dqg](ParamArray args As Object()) As String
            Return NameOf([dqg])
        End Function
        Public Shared Function [drl](ParamArray args As Object()) As String
            Return NameOf([drl])
        End Function
        Public Shared Function [drm](ParamArray args As Object()) As String
            Return NameOf([drm])
        End Function
        Public Shared Function [drn](ParamArray args As Object()) As String
            Return NameOf([drn])
        End Function
        Public Shared Function [dro](ParamArray args As Object()) As String
            Return NameOf([dro])
        End Function
        Public Shared Function [drp](ParamArray args As Object()) As String
            Return NameOf([drp])
        End Function
        Public Shared Function [drq](ParamArray args As Object()) As String
            Return NameOf([drq])
        End Function
        Public Shared Function [drr](ParamArray args As Object()) As String
            Return NameOf([drr])
        End Function
        Public Shared Function [drs](ParamArray args As Object()) As String
            Return NameOf([drs])
        End Function
        Public Shared Function [drt](ParamArray args As Object()) As String
            Return NameOf([drt])
        End Function
        Public Shared Function [dru](ParamArray args As Object()) As String
            Return NameOf([dru])
        End Function
        Public Shared Function [drv](ParamArray args As Object()) As String
            Return NameOf([drv])
        End Function
        Public Shared Function [drw](ParamArray args As Object()) As String
            Return NameOf([drw])
        End Function
        Public Shared Function [drx](ParamArray args As Object()) As String
            Return NameOf([drx])
        End Function
        Public Shared Function [dry](ParamArray args As Object()) As String
            Return NameOf([dry])
        End Function
        Public Shared Function [drz](ParamArray args As Object()) As String
            Return NameOf([drz])
        End Function
        Public Shared Function [dsa](ParamArray args As Object()) As String
            Return NameOf([dsa])
        End Function
        Public Shared Function [dsb](ParamArray args As Object()) As String
            Return NameOf([dsb])
        End Function
        Public Shared Function [dsc](ParamArray args As Object()) As String
            Return NameOf([dsc])
        End Function
        Public Shared Function [dsd](ParamArray args As Object()) As String
            Return NameOf([dsd])
        End Function
        Public Shared Function [dse](ParamArray args As Object()) As String
            Return NameOf([dse])
        End Function
        Public Shared Function [dsf](ParamArray args As Object()) As String
            Return NameOf([dsf])
        End Function
        Public Shared Function [dsg](ParamArray args As Object()) As String
            Return NameOf([dsg])
        End Function
        Public Shared Function [dsh](ParamArray args As Object()) As String
            Return NameOf([dsh])
        End Function
        Public Shared Function [dsi](ParamArray args As Object()) As String
            Return NameOf([dsi])
        End Function
        Public Shared Function [dsj](ParamArray args As Object()) As String
            Return NameOf([dsj])
        End Function
        Public Shared Function [dsk](ParamArray args As Object()) As String
            Return NameOf([dsk])
        End Function
        Public Shared Function [dsl](ParamArray args As Object()) As String
            Return NameOf([dsl])
        End Function
        Public Shared Function [dsm](ParamArray args As Object()) As String
            Return NameOf([dsm])
        End Function
        Public Shared Function [dsn](ParamArray args As Object()) As String
            Return NameOf([dsn])
        End Function
        Public Shared Function [dso](ParamArray args As Object()) As String
            Return NameOf([dso])
        End Function
        Public Shared Function [dsp](ParamArray args As Object()) As String
            Return NameOf([dsp])
        End Function
        Public Shared Function [dsq](ParamArray args As Object()) As String
            Return NameOf([dsq])
        End Function
        Public Shared Function [dsr](ParamArray args As Object()) As String
            Return NameOf([dsr])
        End Function
        Public Shared Function [dss](ParamArray args As Object()) As String
            Return NameOf([dss])
        End Function
        Public Shared Function [dst](ParamArray args As Object()) As String
            Return NameOf([dst])
        End Function
        Public Shared Function [dsu](ParamArray args As Object()) As String
            Return NameOf([dsu])
        End Function
        Public Shared Function [dsv](ParamArray args As Object()) As String
            Return NameOf([dsv])
        End Function
        Public Shared Function [dsw](ParamArray args As Object()) As String
            Return NameOf([dsw])
        End Function
        Public Shared Function [dsx](ParamArray args As Object()) As String
            Return NameOf([dsx])
        End Function
        Public Shared Function [dsy](ParamArray args As Object()) As String
            Return NameOf([dsy])
        End Function
        Public Shared Function [dsz](ParamArray args As Object()) As String
            Return NameOf([dsz])
        End Function
        Public Shared Function [dta](ParamArray args As Object()) As String
            Return NameOf([dta])
        End Function
        Public Shared Function [dtb](ParamArray args As Object()) As String
            Return NameOf([dtb])
        End Function
        Public Shared Function [dtj](ParamArray args As Object()) As String
            Return NameOf([dtj])
        End Function
        Public Shared Function [dtm](ParamArray args As Object()) As String
            Return NameOf([dtm])
        End Function
        Public Shared Function [dto](ParamArray args As Object()) As String
            Return NameOf([dto])
        End Function
        Public Shared Function [dtq](ParamArray args As Object()) As String
            Return NameOf([dtq])
        End Function
        Public Shared Function [dts](ParamArray args As Object()) As String
            Return NameOf([dts])
        End Function
        Public Shared Function [dtu](ParamArray args As Object()) As String
            Return NameOf([dtu])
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
        Public Shared Function [dua](ParamArray args As Object()) As String
            Return NameOf([dua])
        End Function
        Public Shared Function [dub](ParamArray args As Object()) As String
            Return NameOf([dub])
        End Function
        Public Shared Function [duc](ParamArray args As Object()) As String
            Return NameOf([duc])
        End Function
        Public Shared Function [dud](ParamArray args As Object()) As String
            Return NameOf([dud])
        End Function
        Public Shared Function [due](ParamArray args As Object()) As String
            Return NameOf([due])
        End Function
        Public Shared Function [duf](ParamArray args As Object()) As String
            Return NameOf([duf])
        End Function
        Public Shared Function [dug](ParamArray args As Object()) As String
            Return NameOf([dug])
        End Function
        Public Shared Function [duh](ParamArray args As Object()) As String
            Return NameOf([duh])
        End Function
        Public Shared Function [dui](ParamArray args As Object()) As String
            Return NameOf([dui])
        End Function
        Public Shared Function [duj](ParamArray args As Object()) As String
            Return NameOf([duj])
        End Function
        Public Shared Function [duk](ParamArray args As Object()) As String
            Return NameOf([duk])
        End Function
        Public Shared Function [dul](ParamArray args As Object()) As String
            Return NameOf([dul])
        End Function
        Public Shared Function [dum](ParamArray args As Object()) As String
            Return NameOf([dum])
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
        Public Shared Function [dvl](ParamArray args As Object()) As String
            Return NameOf([dvl])
        End Function
        Public Shared Function [dvm](ParamArray args As Object()) As String
            Return NameOf([dvm])
        End Function
        Public Shared Function [dvp](ParamArray args As Object()) As String
            Return NameOf([dvp])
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
        Public Shared Function [dwv](ParamArray args As Object()) As String
            Return NameOf([dwv])
        End Function
        Public Shared Function [dww](ParamArray args As Object()) As String
            Return NameOf([dww])
        End Function
        Public Shared Function [dwx](ParamArray args As Object()) As String
            Return NameOf([dwx])
        End Function
        Public Shared Function [editmappingsettings_Text](ParamArray args As Object()) As String
            Return NameOf([editmappingsettings_Text])
        End Function
        Public Shared Function [emc](ParamArray args As Object()) As String
            Return NameOf([emc])
        End Function
        Public Shared Function [emn](ParamArray args As Object()) As String
            Return NameOf([emn])
        End Function
        Public Shared Function [emr](ParamArray args As Object()) As String
            Return NameOf([emr])
        End Function
        Public Shared Function [eng](ParamArray args As Object()) As String
            Return NameOf([eng])
        End Function
        Public Shared Function [enh](ParamArray args As Object()) As String
            Return NameOf([enh])
        End Function
        Public Shared Function [enj](ParamArray args As Object()) As String
            Return NameOf([enj])
        End Function
        Public Shared Function [enk](ParamArray args As Object()) As String
            Return NameOf([enk])
        End Function
        Public Shared Function [eob](ParamArray args As Object()) As String
            Return NameOf([eob])
        End Function
        Public Shared Function [eon](ParamArray args As Object()) As String
            Return NameOf([eon])
        End Function
        Public Shared Function [eoo](ParamArray args As Object()) As String
            Return NameOf([eoo])
        End Function
        Public Shared Function [eop](ParamArray args As Object()) As String
            Return NameOf([eop])
        End Function
        Public Shared Function [eoq](ParamArray args As Object()) As String
            Return NameOf([eoq])
        End Function
        Public Shared Function [eor](ParamArray args As Object()) As String
            Return NameOf([eor])
        End Function
        Public Shared Function [eos](ParamArray args As Object()) As String
            Return NameOf([eos])
        End Function
        Public Shared Function [eot](ParamArray args As Object()) As String
            Return NameOf([eot])
        End Function
        Public Shared Function [eou](ParamArray args As Object()) As String
            Return NameOf([eou])
        End Function
        Public Shared Function [eov](ParamArray args As Object()) As String
            Return NameOf([eov])
        End Function
        Public Shared Function [epw](ParamArray args As Object()) As String
            Return NameOf([epw])
        End Function
        Public Shared Function [epy](ParamArray args As Object()) As String
            Return NameOf([epy])
        End Function
        Public Shared Function [eqa](ParamArray args As Object()) As String
            Return NameOf([eqa])
        End Function
        Public Shared Function [eqb](ParamArray args As Object()) As String
            Return NameOf([eqb])
        End Function
        Public Shared Function [errGeneral](ParamArray args As Object()) As String
            Return NameOf([errGeneral])
        End Function
        Public Shared Function [errLoadingDomain](ParamArray args As Object()) As String
            Return NameOf([errLoadingDomain])
        End Function
        Public Shared Function [errLoadingTemplates](ParamArray args As Object()) As String
            Return NameOf([errLoadingTemplates])
        End Function
        Public Shared Function [errMaxFileNameSmaller](ParamArray args As Object()) As String
            Return NameOf([errMaxFileNameSmaller])
        End Function
        Public Shared Function [errMaxFileSmaller](ParamArray args As Object()) As String
            Return NameOf([errMaxFileSmaller])
        End Function
        Public Shared Function [errMaximumFolderNameSmaller](ParamArray args As Object()) As String
            Return NameOf([errMaximumFolderNameSmaller])
        End Function
        Public Shared Function [errNameLength](ParamArray args As Object()) As String
            Return NameOf([errNameLength])
        End Function
        Public Shared Function [errSaveTemplate](ParamArray args As Object()) As String
            Return NameOf([errSaveTemplate])
        End Function
        Public Shared Function [errTaskGeneralSettingsControl](ParamArray args As Object()) As String
            Return NameOf([errTaskGeneralSettingsControl])
        End Function
        Public Shared Function [ert](ParamArray args As Object()) As String
            Return NameOf([ert])
        End Function
        Public Shared Function [eru](ParamArray args As Object()) As String
            Return NameOf([eru])
        End Function
        Public Shared Function [erv](ParamArray args As Object()) As String
            Return NameOf([erv])
        End Function
        Public Shared Function [erw](ParamArray args As Object()) As String
            Return NameOf([erw])
        End Function
        Public Shared Function [erx](ParamArray args As Object()) As String
            Return NameOf([erx])
        End Function
        Public Shared Function [ery](ParamArray args As Object()) As String
            Return NameOf([ery])
        End Function
        Public Shared Function [erz](ParamArray args As Object()) As String
            Return NameOf([erz])
        End Function
        Public Shared Function [esa](ParamArray args As Object()) As String
            Return NameOf([esa])
        End Function
        Public Shared Function [esb](ParamArray args As Object()) As String
            Return NameOf([esb])
        End Function
        Public Shared Function [esc](ParamArray args As Object()) As String
            Return NameOf([esc])
        End Function
        Public Shared Function [esd](ParamArray args As Object()) As String
            Return NameOf([esd])
        End Function
        Public Shared Function [ese](ParamArray args As Object()) As String
            Return NameOf([ese])
        End Function
        Public Shared Function [esf](ParamArray args As Object()) As String
            Return NameOf([esf])
        End Function
        Public Shared Function [esg](ParamArray args As Object()) As String
            Return NameOf([esg])
        End Function
        Public Shared Function [esh](ParamArray args As Object()) As String
            Return NameOf([esh])
        End Function
        Public Shared Function [esi](ParamArray args As Object()) As String
            Return NameOf([esi])
        End Function
        Public Shared Function [esj](ParamArray args As Object()) As String
            Return NameOf([esj])
        End Function
        Public Shared Function [esk](ParamArray args As Object()) As String
            Return NameOf([esk])
        End Function
        Public Shared Function [esl](ParamArray args As Object()) As String
            Return NameOf([esl])
        End Function
        Public Shared Function [esm](ParamArray args As Object()) As String
            Return NameOf([esm])
        End Function
        Public Shared Function [esn](ParamArray args As Object()) As String
            Return NameOf([esn])
        End Function
        Public Shared Function [eso](ParamArray args As Object()) As String
            Return NameOf([eso])
        End Function
        Public Shared Function [esp](ParamArray args As Object()) As String
            Return NameOf([esp])
        End Function
        Public Shared Function [esq](ParamArray args As Object()) As String
            Return NameOf([esq])
        End Function
        Public Shared Function [esr](ParamArray args As Object()) As String
            Return NameOf([esr])
        End Function
        Public Shared Function [ess](ParamArray args As Object()) As String
            Return NameOf([ess])
        End Function
        Public Shared Function [est](ParamArray args As Object()) As String
            Return NameOf([est])
        End Function
        Public Shared Function [esu](ParamArray args As Object()) As String
            Return NameOf([esu])
        End Function
        Public Shared Function [esv](ParamArray args As Object()) As String
            Return NameOf([esv])
        End Function
        Public Shared Function [esw](ParamArray args As Object()) As String
            Return NameOf([esw])
        End Function
        Public Shared Function [esx](ParamArray args As Object()) As String
            Return NameOf([esx])
        End Function
        Public Shared Function [esy](ParamArray args As Object()) As String
            Return NameOf([esy])
        End Function
        Public Shared Function [esz](ParamArray args As Object()) As String
            Return NameOf([esz])
        End Function
        Public Shared Function [eta](ParamArray args As Object()) As String
            Return NameOf([eta])
        End Function
        Public Shared Function [etb](ParamArray args As Object()) As String
            Return NameOf([etb])
        End Function
        Public Shared Function [etc](ParamArray args As Object()) As String
            Return NameOf([etc])
        End Function
        Public Shared Function [etd](ParamArray args As Object()) As String
            Return NameOf([etd])
        End Function
        Public Shared Function [ete](ParamArray args As Object()) As String
            Return NameOf([ete])
        End Function
        Public Shared Function [etf](ParamArray args As Object()) As String
            Return NameOf([etf])
        End Function
        Public Shared Function [etg](ParamArray args As Object()) As String
            Return NameOf([etg])
        End Function
        Public Shared Function [eth](ParamArray args As Object()) As String
            Return NameOf([eth])
        End Function
        Public Shared Function [eti](ParamArray args As Object()) As String
            Return NameOf([eti])
        End Function
        Public Shared Function [etj](ParamArray args As Object()) As String
            Return NameOf([etj])
        End Function
        Public Shared Function [etk](ParamArray args As Object()) As String
            Return NameOf([etk])
        End Function
        Public Shared Function [etl](ParamArray args As Object()) As String
            Return NameOf([etl])
        End Function
        Public Shared Function [etm](ParamArray args As Object()) As String
            Return NameOf([etm])
        End Function
        Public Shared Function [etn](ParamArray args As Object()) As String
            Return NameOf([etn])
        End Function
        Public Shared Function [eto](ParamArray args As Object()) As String
            Return NameOf([eto])
        End Function
        Public Shared Function [etp](ParamArray args As Object()) As String
            Return NameOf([etp])
        End Function
        Public Shared Function [etq](ParamArray args As Object()) As String
            Return NameOf([etq])
        End Function
        Public Shared Function [etr](ParamArray args As Object()) As String
            Return NameOf([etr])
        End Function
        Public Shared Function [ets](ParamArray args As Object()) As String
            Return NameOf([ets])
        End Function
        Public Shared Function [ett](ParamArray args As Object()) As String
            Return NameOf([ett])
        End Function
        Public Shared Function [exz](ParamArray args As Object()) As String
            Return NameOf([exz])
        End Function
        Public Shared Function [eyb](ParamArray args As Object()) As String
            Return NameOf([eyb])
        End Function
        Public Shared Function [eyc](ParamArray args As Object()) As String
            Return NameOf([eyc])
        End Function
        Public Shared Function [eyh](ParamArray args As Object()) As String
            Return NameOf([eyh])
        End Function
        Public Shared Function [eyj](ParamArray args As Object()) As String
            Return NameOf([eyj])
        End Function
        Public Shared Function [eys](ParamArray args As Object()) As String
            Return NameOf([eys])
        End Function
        Public Shared Function [eze](ParamArray args As Object()) As String
            Return NameOf([eze])
        End Function
        Public Shared Function [fiftyhundred](ParamArray args As Object()) As String
            Return NameOf([fiftyhundred])
        End Function
        Public Shared Function [flp](ParamArray args As Object()) As String
            Return NameOf([flp])
        End Function
        Public Shared Function [fml](ParamArray args As Object()) As String
            Return NameOf([fml])
        End Function
        Public Shared Function [fpf](ParamArray args As Object()) As String
            Return NameOf([fpf])
        End Function
        Public Shared Function [ftt](ParamArray args As Object()) As String
            Return NameOf([ftt])
        End Function
        Public Shared Function [ftx](ParamArray args As Object()) As String
            Return NameOf([ftx])
        End Function
        Public Shared Function [gbc](ParamArray args As Object()) As String
            Return NameOf([gbc])
        End Function
        Public Shared Function [gev](ParamArray args As Object()) As String
            Return NameOf([gev])
        End Function
        Public Shared Function [ggf](ParamArray args As Object()) As String
            Return NameOf([ggf])
        End Function
        Public Shared Function [ggg](ParamArray args As Object()) As String
            Return NameOf([ggg])
        End Function
        Public Shared Function [ggh](ParamArray args As Object()) As String
            Return NameOf([ggh])
        End Function
        Public Shared Function [ggi](ParamArray args As Object()) As String
            Return NameOf([ggi])
        End Function
        Public Shared Function [ggj](ParamArray args As Object()) As String
            Return NameOf([ggj])
        End Function
        Public Shared Function [ggk](ParamArray args As Object()) As String
            Return NameOf([ggk])
        End Function
        Public Shared Function [ggl](ParamArray args As Object()) As String
            Return NameOf([ggl])
        End Function
        Public Shared Function [ggm](ParamArray args As Object()) As String
            Return NameOf([ggm])
        End Function
        Public Shared Function [ggn](ParamArray args As Object()) As String
            Return NameOf([ggn])
        End Function
        Public Shared Function [ggo](ParamArray args As Object()) As String
            Return NameOf([ggo])
        End Function
        Public Shared Function [ggp](ParamArray args As Object()) As String
            Return NameOf([ggp])
        End Function
        Public Shared Function [ggq](ParamArray args As Object()) As String
            Return NameOf([ggq])
        End Function
        Public Shared Function [ggr](ParamArray args As Object()) As String
            Return NameOf([ggr])
        End Function
        Public Shared Function [ggs](ParamArray args As Object()) As String
            Return NameOf([ggs])
        End Function
        Public Shared Function [ggt](ParamArray args As Object()) As String
            Return NameOf([ggt])
        End Function
        Public Shared Function [ggu](ParamArray args As Object()) As String
            Return NameOf([ggu])
        End Function
        Public Shared Function [ggv](ParamArray args As Object()) As String
            Return NameOf([ggv])
        End Function
        Public Shared Function [ggw](ParamArray args As Object()) As String
            Return NameOf([ggw])
        End Function
        Public Shared Function [ggx](ParamArray args As Object()) As String
            Return NameOf([ggx])
        End Function
        Public Shared Function [ggy](ParamArray args As Object()) As String
            Return NameOf([ggy])
        End Function
        Public Shared Function [ggz](ParamArray args As Object()) As String
            Return NameOf([ggz])
        End Function
        Public Shared Function [gha](ParamArray args As Object()) As String
            Return NameOf([gha])
        End Function
        Public Shared Function [ghb](ParamArray args As Object()) As String
            Return NameOf([ghb])
        End Function
        Public Shared Function [ghc](ParamArray args As Object()) As String
            Return NameOf([ghc])
        End Function
        Public Shared Function [ghd](ParamArray args As Object()) As String
            Return NameOf([ghd])
        End Function
        Public Shared Function [ghe](ParamArray args As Object()) As String
            Return NameOf([ghe])
        End Function
        Public Shared Function [ghf](ParamArray args As Object()) As String
            Return NameOf([ghf])
        End Function
        Public Shared Function [ghg](ParamArray args As Object()) As String
            Return NameOf([ghg])
        End Function
        Public Shared Function [ghh](ParamArray args As Object()) As String
            Return NameOf([ghh])
        End Function
        Public Shared Function [ghi](ParamArray args As Object()) As String
            Return NameOf([ghi])
        End Function
        Public Shared Function [ghj](ParamArray args As Object()) As String
            Return NameOf([ghj])
        End Function
        Public Shared Function [ghk](ParamArray args As Object()) As String
            Return NameOf([ghk])
        End Function
        Public Shared Function [ghl](ParamArray args As Object()) As String
            Return NameOf([ghl])
        End Function
        Public Shared Function [ghm](ParamArray args As Object()) As String
            Return NameOf([ghm])
        End Function
        Public Shared Function [ghn](ParamArray args As Object()) As String
            Return NameOf([ghn])
        End Function
        Public Shared Function [gho](ParamArray args As Object()) As String
            Return NameOf([gho])
        End Function
        Public Shared Function [ghp](ParamArray args As Object()) As String
            Return NameOf([ghp])
        End Function
        Public Shared Function [ghq](ParamArray args As Object()) As String
            Return NameOf([ghq])
        End Function
        Public Shared Function [ghr](ParamArray args As Object()) As String
            Return NameOf([ghr])
        End Function
        Public Shared Function [ghs](ParamArray args As Object()) As String
            Return NameOf([ghs])
        End Function
        Public Shared Function [ght](ParamArray args As Object()) As String
            Return NameOf([ght])
        End Function
        Public Shared Function [ghu](ParamArray args As Object()) As String
            Return NameOf([ghu])
        End Function
        Public Shared Function [ghv](ParamArray args As Object()) As String
            Return NameOf([ghv])
        End Function
        Public Shared Function [ghw](ParamArray args As Object()) As String
            Return NameOf([ghw])
        End Function
        Public Shared Function [ghx](ParamArray args As Object()) As String
            Return NameOf([ghx])
        End Function
        Public Shared Function [ghy](ParamArray args As Object()) As String
            Return NameOf([ghy])
        End Function
        Public Shared Function [ghz](ParamArray args As Object()) As String
            Return NameOf([ghz])
        End Function
        Public Shared Function [gia](ParamArray args As Object()) As String
            Return NameOf([gia])
        End Function
        Public Shared Function [gib](ParamArray args As Object()) As String
            Return NameOf([gib])
        End Function
        Public Shared Function [gic](ParamArray args As Object()) As String
            Return NameOf([gic])
        End Function
        Public Shared Function [gid](ParamArray args As Object()) As String
            Return NameOf([gid])
        End Function
        Public Shared Function [gie](ParamArray args As Object()) As String
            Return NameOf([gie])
        End Function
        Public Shared Function [gif](ParamArray args As Object()) As String
            Return NameOf([gif])
        End Function
        Public Shared Function [gig](ParamArray args As Object()) As String
            Return NameOf([gig])
        End Function
        Public Shared Function [gih](ParamArray args As Object()) As String
            Return NameOf([gih])
        End Function
        Public Shared Function [gii](ParamArray args As Object()) As String
            Return NameOf([gii])
        End Function
        Public Shared Function [gij](ParamArray args As Object()) As String
            Return NameOf([gij])
        End Function
        Public Shared Function [gik](ParamArray args As Object()) As String
            Return NameOf([gik])
        End Function
        Public Shared Function [gkl](ParamArray args As Object()) As String
            Return NameOf([gkl])
        End Function
        Public Shared Function [gkv](ParamArray args As Object()) As String
            Return NameOf([gkv])
        End Function
        Public Shared Function [gkw](ParamArray args As Object()) As String
            Return NameOf([gkw])
        End Function
        Public Shared Function [gkx](ParamArray args As Object()) As String
            Return NameOf([gkx])
        End Function
        Public Shared Function [gky](ParamArray args As Object()) As String
            Return NameOf([gky])
        End Function
        Public Shared Function [gkz](ParamArray args As Object()) As String
            Return NameOf([gkz])
        End Function
        Public Shared Function [gla](ParamArray args As Object()) As String
            Return NameOf([gla])
        End Function
        Public Shared Function [glb](ParamArray args As Object()) As String
            Return NameOf([glb])
        End Function
        Public Shared Function [glc](ParamArray args As Object()) As String
            Return NameOf([glc])
        End Function
        Public Shared Function [gld](ParamArray args As Object()) As String
            Return NameOf([gld])
        End Function
        Public Shared Function [glp](ParamArray args As Object()) As String
            Return NameOf([glp])
        End Function
        Public Shared Function [glq](ParamArray args As Object()) As String
            Return NameOf([glq])
        End Function
        Public Shared Function [glr](ParamArray args As Object()) As String
            Return NameOf([glr])
        End Function
        Public Shared Function [gls](ParamArray args As Object()) As String
            Return NameOf([gls])
        End Function
        Public Shared Function [glt](ParamArray args As Object()) As String
            Return NameOf([glt])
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
        Public Shared Function [gmm](ParamArray args As Object()) As String
            Return NameOf([gmm])
        End Function
        Public Shared Function [gmx](ParamArray args As Object()) As String
            Return NameOf([gmx])
        End Function
        Public Shared Function [gmy](ParamArray args As Object()) As String
            Return NameOf([gmy])
        End Function
        Public Shared Function [gnb](ParamArray args As Object()) As String
            Return NameOf([gnb])
        End Function
        Public Shared Function [gnc](ParamArray args As Object()) As String
            Return NameOf([gnc])
        End Function
        Public Shared Function [gnd](ParamArray args As Object()) As String
            Return NameOf([gnd])
        End Function
        Public Shared Function [gne](ParamArray args As Object()) As String
            Return NameOf([gne])
        End Function
        Public Shared Function [gnf](ParamArray args As Object()) As String
            Return NameOf([gnf])
        End Function
        Public Shared Function [gng](ParamArray args As Object()) As String
            Return NameOf([gng])
        End Function
        Public Shared Function [gnh](ParamArray args As Object()) As String
            Return NameOf([gnh])
        End Function
        Public Shared Function [gni](ParamArray args As Object()) As String
            Return NameOf([gni])
        End Function
        Public Shared Function [gnj](ParamArray args As Object()) As String
            Return NameOf([gnj])
        End Function
        Public Shared Function [gnk](ParamArray args As Object()) As String
            Return NameOf([gnk])
        End Function
        Public Shared Function [gnl](ParamArray args As Object()) As String
            Return NameOf([gnl])
        End Function
        Public Shared Function [gnm](ParamArray args As Object()) As String
            Return NameOf([gnm])
        End Function
        Public Shared Function [gnn](ParamArray args As Object()) As String
            Return NameOf([gnn])
        End Function
        Public Shared Function [gno](ParamArray args As Object()) As String
            Return NameOf([gno])
        End Function
        Public Shared Function [gnp](ParamArray args As Object()) As String
            Return NameOf([gnp])
        End Function
        Public Shared Function [gnq](ParamArray args As Object()) As String
            Return NameOf([gnq])
        End Function
        Public Shared Function [gnr](ParamArray args As Object()) As String
            Return NameOf([gnr])
        End Function
        Public Shared Function [gns](ParamArray args As Object()) As String
            Return NameOf([gns])
        End Function
        Public Shared Function [gnt](ParamArray args As Object()) As String
            Return NameOf([gnt])
        End Function
        Public Shared Function [gnu](ParamArray args As Object()) As String
            Return NameOf([gnu])
        End Function
        Public Shared Function [gnv](ParamArray args As Object()) As String
            Return NameOf([gnv])
        End Function
        Public Shared Function [gnw](ParamArray args As Object()) As String
            Return NameOf([gnw])
        End Function
        Public Shared Function [gnx](ParamArray args As Object()) As String
            Return NameOf([gnx])
        End Function
        Public Shared Function [gny](ParamArray args As Object()) As String
            Return NameOf([gny])
        End Function
        Public Shared Function [gnz](ParamArray args As Object()) As String
            Return NameOf([gnz])
        End Function
        Public Shared Function [goa](ParamArray args As Object()) As String
            Return NameOf([goa])
        End Function
        Public Shared Function [gob](ParamArray args As Object()) As String
            Return NameOf([gob])
        End Function
        Public Shared Function [goc](ParamArray args As Object()) As String
            Return NameOf([goc])
        End Function
        Public Shared Function [god](ParamArray args As Object()) As String
            Return NameOf([god])
        End Function
        Public Shared Function [goe](ParamArray args As Object()) As String
            Return NameOf([goe])
        End Function
        Public Shared Function [gof](ParamArray args As Object()) As String
            Return NameOf([gof])
        End Function
        Public Shared Function [gog](ParamArray args As Object()) As String
            Return NameOf([gog])
        End Function
        Public Shared Function [gpb](ParamArray args As Object()) As String
            Return NameOf([gpb])
        End Function
        ''' <summary>The destination tree's view id (ImportForm's designer makes a Guid of it): the empty Guid.</summary>
        Public Shared Function [gpc](ParamArray args As Object()) As String
            Return Guid.Empty.ToString()
        End Function
        Public Shared Function [gpe](ParamArray args As Object()) As String
            Return NameOf([gpe])
        End Function
        Public Shared Function [gpw](ParamArray args As Object()) As String
            Return NameOf([gpw])
        End Function
        Public Shared Function [gpx](ParamArray args As Object()) As String
            Return NameOf([gpx])
        End Function
        Public Shared Function [lbl1](ParamArray args As Object()) As String
            Return NameOf([lbl1])
        End Function
        Public Shared Function [lbl99](ParamArray args As Object()) As String
            Return NameOf([lbl99])
        End Function
        Public Shared Function [lblAlternateproperty](ParamArray args As Object()) As String
            Return NameOf([lblAlternateproperty])
        End Function
        Public Shared Function [lblColumnMapping](ParamArray args As Object()) As String
            Return NameOf([lblColumnMapping])
        End Function
        Public Shared Function [lblColumns](ParamArray args As Object()) As String
            Return NameOf([lblColumns])
        End Function
        Public Shared Function [lblDomain](ParamArray args As Object()) As String
            Return NameOf([lblDomain])
        End Function
        Public Shared Function [lblDomainText](ParamArray args As Object()) As String
            Return NameOf([lblDomainText])
        End Function
        Public Shared Function [lblFileName](ParamArray args As Object()) As String
            Return NameOf([lblFileName])
        End Function
        Public Shared Function [lblFolder](ParamArray args As Object()) As String
            Return NameOf([lblFolder])
        End Function
        Public Shared Function [lblFolderName](ParamArray args As Object()) As String
            Return NameOf([lblFolderName])
        End Function
        Public Shared Function [lblMaxFolderNameLengthCheckBox](ParamArray args As Object()) As String
            Return NameOf([lblMaxFolderNameLengthCheckBox])
        End Function
        Public Shared Function [lblNote](ParamArray args As Object()) As String
            Return NameOf([lblNote])
        End Function
        Public Shared Function [lblNote1](ParamArray args As Object()) As String
            Return NameOf([lblNote1])
        End Function
        Public Shared Function [lblNote2](ParamArray args As Object()) As String
            Return NameOf([lblNote2])
        End Function
        Public Shared Function [lblOptional](ParamArray args As Object()) As String
            Return NameOf([lblOptional])
        End Function
        Public Shared Function [lblPermission](ParamArray args As Object()) As String
            Return NameOf([lblPermission])
        End Function
        Public Shared Function [lblPermissionOptional](ParamArray args As Object()) As String
            Return NameOf([lblPermissionOptional])
        End Function
        Public Shared Function [lblUser](ParamArray args As Object()) As String
            Return NameOf([lblUser])
        End Function
        Public Shared Function [lblValidateMapping](ParamArray args As Object()) As String
            Return NameOf([lblValidateMapping])
        End Function
        Public Shared Function [lblYes](ParamArray args As Object()) As String
            Return NameOf([lblYes])
        End Function
        Public Shared Function [lblmaxNLengthCheckBox](ParamArray args As Object()) As String
            Return NameOf([lblmaxNLengthCheckBox])
        End Function
        Public Shared Function [lbluser1](ParamArray args As Object()) As String
            Return NameOf([lbluser1])
        End Function
        Public Shared Function [loadingCombos](ParamArray args As Object()) As String
            Return NameOf([loadingCombos])
        End Function
        Public Shared Function [optNo](ParamArray args As Object()) As String
            Return NameOf([optNo])
        End Function
        Public Shared Function [optNo1](ParamArray args As Object()) As String
            Return NameOf([optNo1])
        End Function
        Public Shared Function [optYes](ParamArray args As Object()) As String
            Return NameOf([optYes])
        End Function
        Public Shared Function [people](ParamArray args As Object()) As String
            Return NameOf([people])
        End Function
        Public Shared Function [pnl](ParamArray args As Object()) As String
            Return NameOf([pnl])
        End Function
        Public Shared Function [pnl1](ParamArray args As Object()) As String
            Return NameOf([pnl1])
        End Function
        Public Shared Function [pnl2](ParamArray args As Object()) As String
            Return NameOf([pnl2])
        End Function
        Public Shared Function [txt](ParamArray args As Object()) As String
            Return NameOf([txt])
        End Function
        Public Shared Function [xlblOptional](ParamArray args As Object()) As String
            Return NameOf([xlblOptional])
        End Function
        Public Shared Function [Γ](ParamArray args As Object()) As String
            Return NameOf([Γ])
        End Function
        Public Shared Function [Ε](ParamArray args As Object()) As String
            Return NameOf([Ε])
        End Function
        Public Shared Function [Ι](ParamArray args As Object()) As String
            Return NameOf([Ι])
        End Function
        Public Shared Function [Λ](ParamArray args As Object()) As String
            Return NameOf([Λ])
        End Function
        Public Shared Function [ά](ParamArray args As Object()) As String
            Return NameOf([ά])
        End Function
        Public Shared Function [κ](ParamArray args As Object()) As String
            Return NameOf([κ])
        End Function
        Public Shared Function [ς](ParamArray args As Object()) As String
            Return NameOf([ς])
        End Function
        Public Shared Function [Љ](ParamArray args As Object()) As String
            Return NameOf([Љ])
        End Function
        Public Shared Function [Џ](ParamArray args As Object()) As String
            Return NameOf([Џ])
        End Function
        Public Shared Function [О](ParamArray args As Object()) As String
            Return NameOf([О])
        End Function
        Public Shared Function [П](ParamArray args As Object()) As String
            Return NameOf([П])
        End Function
        Public Shared Function [Р](ParamArray args As Object()) As String
            Return NameOf([Р])
        End Function
        Public Shared Function [Ш](ParamArray args As Object()) As String
            Return NameOf([Ш])
        End Function
        Public Shared Function [Ю](ParamArray args As Object()) As String
            Return NameOf([Ю])
        End Function
        Public Shared Function [й](ParamArray args As Object()) As String
            Return NameOf([й])
        End Function
        Public Shared Function [ч](ParamArray args As Object()) As String
            Return NameOf([ч])
        End Function
        Public Shared Function [ђ](ParamArray args As Object()) As String
            Return NameOf([ђ])
        End Function
        Public Shared Function [і](ParamArray args As Object()) As String
            Return NameOf([і])
        End Function
        Public Shared Function [Қ](ParamArray args As Object()) As String
            Return NameOf([Қ])
        End Function
    End Class
End Namespace

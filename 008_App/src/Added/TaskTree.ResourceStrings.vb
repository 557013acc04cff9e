' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace TaskTree
    Friend NotInheritable Class ResourceStrings
        Public Shared Function AboutPrefix() As String
            Return NameOf(AboutPrefix)
        End Function
        Public Shared Function AboutSuffix() As String
            Return NameOf(AboutSuffix)
        End Function
        Public Shared Function ActionEightCommand() As String
            Return NameOf(ActionEightCommand)
        End Function
        Public Shared Function ActionElevenCommand() As String
            Return NameOf(ActionElevenCommand)
        End Function
        Public Shared Function ActionFiveArgument() As String
            Return NameOf(ActionFiveArgument)
        End Function
        Public Shared Function ActionFiveCommand() As String
            Return NameOf(ActionFiveCommand)
        End Function
        Public Shared Function ActionFourCommand() As String
            Return NameOf(ActionFourCommand)
        End Function
        Public Shared Function ActionOneCommand() As String
            Return NameOf(ActionOneCommand)
        End Function
        Public Shared Function ActionSixCommand() As String
            Return NameOf(ActionSixCommand)
        End Function
        Public Shared Function ActionTenCommand() As String
            Return NameOf(ActionTenCommand)
        End Function
        Public Shared Function ActionThirteenArgument() As String
            Return NameOf(ActionThirteenArgument)
        End Function
        Public Shared Function ActionThirteenCommand() As String
            Return NameOf(ActionThirteenCommand)
        End Function
        Public Shared Function ActionThreeCommand() As String
            Return NameOf(ActionThreeCommand)
        End Function
        Public Shared Function ActionTwelveCommand() As String
            Return NameOf(ActionTwelveCommand)
        End Function
        Public Shared Function ActionTwoCommand() As String
            Return NameOf(ActionTwoCommand)
        End Function
        Public Shared Function ActivityLogCommand() As String
            Return NameOf(ActivityLogCommand)
        End Function
        Public Shared Function AllCategories() As String
            Return NameOf(AllCategories)
        End Function
        Public Shared Function AllTaskListsName() As String
            Return NameOf(AllTaskListsName)
        End Function
        Public Shared Function AllTasks() As String
            Return NameOf(AllTasks)
        End Function
        Public Shared Function AnnualPlanType() As String
            Return NameOf(AnnualPlanType)
        End Function
        Public Shared Function ByteFormat() As String
            Return NameOf(ByteFormat)
        End Function
        Public Shared Function ByteType() As String
            Return NameOf(ByteType)
        End Function
        Public Shared Function ByteUnit() As String
            Return NameOf(ByteUnit)
        End Function
        Public Shared Function CancelSettingsLoadingCode() As String
            Return NameOf(CancelSettingsLoadingCode)
        End Function
        Public Shared Function CategoryElementName() As String
            Return NameOf(CategoryElementName)
        End Function
        Public Shared Function CategoryFileName() As String
            Return NameOf(CategoryFileName)
        End Function
        Public Shared Function CellClickLogMessage() As String
            Return NameOf(CellClickLogMessage)
        End Function
        Public Shared Function CheckLicenseLogMessage() As String
            Return NameOf(CheckLicenseLogMessage)
        End Function
        Public Shared Function ClearFolderLogName() As String
            Return NameOf(ClearFolderLogName)
        End Function
        Public Shared Function ClearFolderLogSource() As String
            Return NameOf(ClearFolderLogSource)
        End Function
        Public Shared Function ClearingSettingsText() As String
            Return NameOf(ClearingSettingsText)
        End Function
        Public Shared Function ClosingBrace() As String
            Return NameOf(ClosingBrace)
        End Function
        Public Shared Function ClosingError() As String
            Return NameOf(ClosingError)
        End Function
        Public Shared Function CollapseLogName() As String
            Return NameOf(CollapseLogName)
        End Function
        Public Shared Function ColorAttribute() As String
            Return NameOf(ColorAttribute)
        End Function
        Public Shared Function CurrentProcessUser() As String
            Return NameOf(CurrentProcessUser)
        End Function
        Public Shared Function CurrentTaskRunTimeUser() As String
            Return NameOf(CurrentTaskRunTimeUser)
        End Function
        Public Shared Function DailyPlanType() As String
            Return NameOf(DailyPlanType)
        End Function
        Public Shared Function DataUsagePrefix() As String
            Return NameOf(DataUsagePrefix)
        End Function
        Public Shared Function DateTimeFormat() As String
            Return NameOf(DateTimeFormat)
        End Function
        Public Shared Function DateTimeType() As String
            Return NameOf(DateTimeType)
        End Function
        Public Shared Function DefaultCategory() As String
            Return NameOf(DefaultCategory)
        End Function
        Public Shared Function DescriptionColumnName() As String
            Return NameOf(DescriptionColumnName)
        End Function
        Public Shared Function DialUpCheckLogName() As String
            Return NameOf(DialUpCheckLogName)
        End Function
        Public Shared Function DialUpLogPrefix() As String
            Return NameOf(DialUpLogPrefix)
        End Function
        Public Shared Function DocFormat() As String
            Return NameOf(DocFormat)
        End Function
        Public Shared Function DocType() As String
            Return NameOf(DocType)
        End Function
        Public Shared Function DomainSeparator() As String
            Return NameOf(DomainSeparator)
        End Function
        Public Shared Function DrawItemLogName() As String
            Return NameOf(DrawItemLogName)
        End Function
        Public Shared Function ElapsedTimeColumn() As String
            Return NameOf(ElapsedTimeColumn)
        End Function
        Public Shared Function EndTimeColumn() As String
            Return NameOf(EndTimeColumn)
        End Function
        Public Shared Function ErrorCaption() As String
            Return NameOf(ErrorCaption)
        End Function
        Public Shared Function ExeFormat() As String
            Return NameOf(ExeFormat)
        End Function
        Public Shared Function ExeType() As String
            Return NameOf(ExeType)
        End Function
        Public Shared Function ExitPendingMessage() As String
            Return NameOf(ExitPendingMessage)
        End Function
        Public Shared Function ExitStatusMessage() As String
            Return NameOf(ExitStatusMessage)
        End Function
        Public Shared Function ExpandLogName() As String
            Return NameOf(ExpandLogName)
        End Function
        Public Shared Function FarmIdLabel() As String
            Return NameOf(FarmIdLabel)
        End Function
        Public Shared Function FileFormat() As String
            Return NameOf(FileFormat)
        End Function
        Public Shared Function FileNameColumn() As String
            Return NameOf(FileNameColumn)
        End Function
        Public Shared Function FileType() As String
            Return NameOf(FileType)
        End Function
        Public Shared Function FontName() As String
            Return NameOf(FontName)
        End Function
        Public Shared Function GetCurrentUserErrorMessage() As String
            Return NameOf(GetCurrentUserErrorMessage)
        End Function
        Public Shared Function GigabyteUnit() As String
            Return NameOf(GigabyteUnit)
        End Function
        Public Shared Function HelpFileMissingMessage() As String
            Return NameOf(HelpFileMissingMessage)
        End Function
        Public Shared Function HelpFileName() As String
            Return NameOf(HelpFileName)
        End Function
        Public Shared Function HistoryLoadedStatus() As String
            Return NameOf(HistoryLoadedStatus)
        End Function
        Public Shared Function HistorySortOrder() As String
            Return NameOf(HistorySortOrder)
        End Function
        Public Shared Function HtmlFormat() As String
            Return NameOf(HtmlFormat)
        End Function
        Public Shared Function HtmlType() As String
            Return NameOf(HtmlType)
        End Function
        Public Shared Function IconColumn() As String
            Return NameOf(IconColumn)
        End Function
        Public Shared Function ImageColumnName() As String
            Return NameOf(ImageColumnName)
        End Function
        Public Shared Function ImageFormat() As String
            Return NameOf(ImageFormat)
        End Function
        Public Shared Function ImageType() As String
            Return NameOf(ImageType)
        End Function
        Public Shared Function IndicatorFontName() As String
            Return NameOf(IndicatorFontName)
        End Function
        Public Shared Function InitializeError() As String
            Return NameOf(InitializeError)
        End Function
        Public Shared Function Int32Format() As String
            Return NameOf(Int32Format)
        End Function
        Public Shared Function Int32Type() As String
            Return NameOf(Int32Type)
        End Function
        Public Shared Function IntegerFormat() As String
            Return NameOf(IntegerFormat)
        End Function
        Public Shared Function IntegerType() As String
            Return NameOf(IntegerType)
        End Function
        Public Shared Function IsTaskColumnName() As String
            Return NameOf(IsTaskColumnName)
        End Function
        Public Shared Function KilobyteUnit() As String
            Return NameOf(KilobyteUnit)
        End Function
        Public Shared Function LaunchedStatus() As String
            Return NameOf(LaunchedStatus)
        End Function
        Public Shared Function LicenseCommand() As String
            Return NameOf(LicenseCommand)
        End Function
        Public Shared Function LimitReachedPlanType() As String
            Return NameOf(LimitReachedPlanType)
        End Function
        Public Shared Function LimitReachedPlanTypeAlt() As String
            Return NameOf(LimitReachedPlanTypeAlt)
        End Function
        Public Shared Function ListNameLabel() As String
            Return NameOf(ListNameLabel)
        End Function
        Public Shared Function ListSeparator() As String
            Return NameOf(ListSeparator)
        End Function
        Public Shared Function LoadCategoriesError() As String
            Return NameOf(LoadCategoriesError)
        End Function
        Public Shared Function LoadHistoryStatus() As String
            Return NameOf(LoadHistoryStatus)
        End Function
        Public Shared Function LoadTaskInfoLogMessage() As String
            Return NameOf(LoadTaskInfoLogMessage)
        End Function
        Public Shared Function LoadTaskName() As String
            Return NameOf(LoadTaskName)
        End Function
        Public Shared Function LoadTasksLogName() As String
            Return NameOf(LoadTasksLogName)
        End Function
        Public Shared Function LoadTasksStatus() As String
            Return NameOf(LoadTasksStatus)
        End Function
        Public Shared Function LoadingHistoriesCode() As String
            Return NameOf(LoadingHistoriesCode)
        End Function
        Public Shared Function LoadingTaskText() As String
            Return NameOf(LoadingTaskText)
        End Function
        Public Shared Function LogModuleName() As String
            Return NameOf(LogModuleName)
        End Function
        Public Shared Function LogSource() As String
            Return NameOf(LogSource)
        End Function
        Public Shared Function MainFormLogCategory() As String
            Return NameOf(MainFormLogCategory)
        End Function
        Public Shared Function MainFormLogSource() As String
            Return NameOf(MainFormLogSource)
        End Function
        Public Shared Function ManualTaskColumn() As String
            Return NameOf(ManualTaskColumn)
        End Function
        Public Shared Function MegabyteUnit() As String
            Return NameOf(MegabyteUnit)
        End Function
        Public Shared Function MetadataTemplateName() As String
            Return NameOf(MetadataTemplateName)
        End Function
        Public Shared Function MetadataTemplatesFilePath() As String
            Return NameOf(MetadataTemplatesFilePath)
        End Function
        Public Shared Function MonthlyPlanType() As String
            Return NameOf(MonthlyPlanType)
        End Function
        Public Shared Function NameAttribute() As String
            Return NameOf(NameAttribute)
        End Function
        Public Shared Function NameColumn() As String
            Return NameOf(NameColumn)
        End Function
        Public Shared Function NotAssigned() As String
            Return NameOf(NotAssigned)
        End Function
        Public Shared Function NotStarted() As String
            Return NameOf(NotStarted)
        End Function
        Public Shared Function OpenTaskExceptionMessage() As String
            Return NameOf(OpenTaskExceptionMessage)
        End Function
        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Public Shared Function PdfFormat() As String
            Return NameOf(PdfFormat)
        End Function
        Public Shared Function PdfType() As String
            Return NameOf(PdfType)
        End Function
        Public Shared Function PeriodUsagePrefix() As String
            Return NameOf(PeriodUsagePrefix)
        End Function
        Public Shared Function PptFormat() As String
            Return NameOf(PptFormat)
        End Function
        Public Shared Function PptType() As String
            Return NameOf(PptType)
        End Function
        Public Shared Function ProcessCheckLogName() As String
            Return NameOf(ProcessCheckLogName)
        End Function
        Public Shared Function ProcessExitLogName() As String
            Return NameOf(ProcessExitLogName)
        End Function
        Public Shared Function ProcessNameColumn() As String
            Return NameOf(ProcessNameColumn)
        End Function
        Public Shared Function ProcessTasks() As String
            Return NameOf(ProcessTasks)
        End Function
        Public Shared Function Progress() As String
            Return NameOf(Progress)
        End Function
        Public Shared Function ProgressSuffix() As String
            Return NameOf(ProgressSuffix)
        End Function
        Public Shared Function ProxySettingsFileName() As String
            Return NameOf(ProxySettingsFileName)
        End Function
        Public Shared Function ReadOnlySuffix() As String
            Return NameOf(ReadOnlySuffix)
        End Function
        Public Shared Function ReadyStatus() As String
            Return NameOf(ReadyStatus)
        End Function
        Public Shared Function RemarksColumn() As String
            Return NameOf(RemarksColumn)
        End Function
        Public Shared Function RootTaskListName() As String
            Return NameOf(RootTaskListName)
        End Function
        Public Shared Function RunTimeSeparator() As String
            Return NameOf(RunTimeSeparator)
        End Function
        Public Shared Function RunTimeSuffix() As String
            Return NameOf(RunTimeSuffix)
        End Function
        Public Shared Function SaveDescriptionLogMessage() As String
            Return NameOf(SaveDescriptionLogMessage)
        End Function
        Public Shared Function ScheduleLogCategory() As String
            Return NameOf(ScheduleLogCategory)
        End Function
        Public Shared Function ScheduleLogMessage() As String
            Return NameOf(ScheduleLogMessage)
        End Function
        Public Shared Function ScheduledTaskPrefix() As String
            Return NameOf(ScheduledTaskPrefix)
        End Function
        Public Shared Function ScheduledTasksCategory() As String
            Return NameOf(ScheduledTasksCategory)
        End Function
        Public Shared Function SchedulerConnectProperty() As String
            Return NameOf(SchedulerConnectProperty)
        End Function
        Public Shared Function SchedulerConnectValue() As String
            Return NameOf(SchedulerConnectValue)
        End Function
        Public Shared Function SchedulerGetTaskMethod() As String
            Return NameOf(SchedulerGetTaskMethod)
        End Function
        Public Shared Function SchedulerProgId() As String
            Return NameOf(SchedulerProgId)
        End Function
        Public Shared Function SelectCategoryError() As String
            Return NameOf(SelectCategoryError)
        End Function
        Public Shared Function SelectMethodName() As String
            Return NameOf(SelectMethodName)
        End Function
        Public Shared Function ServiceEndpointFormat() As String
            Return NameOf(ServiceEndpointFormat)
        End Function
        Public Shared Function ServiceLogSource() As String
            Return NameOf(ServiceLogSource)
        End Function
        Public Shared Function ServicePingFailedText() As String
            Return NameOf(ServicePingFailedText)
        End Function
        Public Shared Function SettingsColumn() As String
            Return NameOf(SettingsColumn)
        End Function
        Public Shared Function ShowProgress() As String
            Return NameOf(ShowProgress)
        End Function
        Public Shared Function SizeUnitSeparator() As String
            Return NameOf(SizeUnitSeparator)
        End Function
        Public Shared Function StartTimeColumn() As String
            Return NameOf(StartTimeColumn)
        End Function
        Public Shared Function StatusCleared() As String
            Return NameOf(StatusCleared)
        End Function
        Public Shared Function StringFormat() As String
            Return NameOf(StringFormat)
        End Function
        Public Shared Function StringType() As String
            Return NameOf(StringType)
        End Function
        Public Shared Function TaskCategoryAttribute() As String
            Return NameOf(TaskCategoryAttribute)
        End Function
        Public Shared Function TaskCenterName() As String
            Return NameOf(TaskCenterName)
        End Function
        Public Shared Function TaskFarmIdMember() As String
            Return NameOf(TaskFarmIdMember)
        End Function
        Public Shared Function TaskFileLogName() As String
            Return NameOf(TaskFileLogName)
        End Function
        Public Shared Function TaskLoadCategoryExceptionMessage() As String
            Return NameOf(TaskLoadCategoryExceptionMessage)
        End Function
        Public Shared Function TaskLoadExceptionMessage() As String
            Return NameOf(TaskLoadExceptionMessage)
        End Function
        Public Shared Function TaskLoadHistoryExceptionMessage() As String
            Return NameOf(TaskLoadHistoryExceptionMessage)
        End Function
        Public Shared Function TaskMappingFileName() As String
            Return NameOf(TaskMappingFileName)
        End Function
        Public Shared Function TaskMetadataTemplateExceptionMessage() As String
            Return NameOf(TaskMetadataTemplateExceptionMessage)
        End Function
        Public Shared Function TaskNameColumn() As String
            Return NameOf(TaskNameColumn)
        End Function
        Public Shared Function TaskNameFilter() As String
            Return NameOf(TaskNameFilter)
        End Function
        Public Shared Function TaskProcessName() As String
            Return NameOf(TaskProcessName)
        End Function
        Public Shared Function TaskRunningMessage() As String
            Return NameOf(TaskRunningMessage)
        End Function
        Public Shared Function TaskSelectionLogMessage() As String
            Return NameOf(TaskSelectionLogMessage)
        End Function
        Public Shared Function TaskSettingsFileName() As String
            Return NameOf(TaskSettingsFileName)
        End Function
        Public Shared Function TaskStateColumnName() As String
            Return NameOf(TaskStateColumnName)
        End Function
        Public Shared Function TaskStateLogSource() As String
            Return NameOf(TaskStateLogSource)
        End Function
        Public Shared Function TaskStatusColumn() As String
            Return NameOf(TaskStatusColumn)
        End Function
        Public Shared Function TaskViewIdMember() As String
            Return NameOf(TaskViewIdMember)
        End Function
        Public Shared Function TasksElement() As String
            Return NameOf(TasksElement)
        End Function
        Public Shared Function TasksRunningMessage() As String
            Return NameOf(TasksRunningMessage)
        End Function
        Public Shared Function TemplateLogSource() As String
            Return NameOf(TemplateLogSource)
        End Function
        Public Shared Function TemplateManagerFileName() As String
            Return NameOf(TemplateManagerFileName)
        End Function
        Public Shared Function TemplatesFolder() As String
            Return NameOf(TemplatesFolder)
        End Function
        Public Shared Function TerabyteUnit() As String
            Return NameOf(TerabyteUnit)
        End Function
        Public Shared Function TypeColumn() As String
            Return NameOf(TypeColumn)
        End Function
        Public Shared Function UnAssignedTasks() As String
            Return NameOf(UnAssignedTasks)
        End Function
        Public Shared Function UnlimitedUsageText() As String
            Return NameOf(UnlimitedUsageText)
        End Function
        Public Shared Function UnlockColumn() As String
            Return NameOf(UnlockColumn)
        End Function
        Public Shared Function UrlFormat() As String
            Return NameOf(UrlFormat)
        End Function
        Public Shared Function UrlType() As String
            Return NameOf(UrlType)
        End Function
        Public Shared Function UsageNotAvailableText() As String
            Return NameOf(UsageNotAvailableText)
        End Function
        Public Shared Function UsageSeparator() As String
            Return NameOf(UsageSeparator)
        End Function
        Public Shared Function UsageSuffix() As String
            Return NameOf(UsageSuffix)
        End Function
        Public Shared Function UsedGigabytesUnit() As String
            Return NameOf(UsedGigabytesUnit)
        End Function
        Public Shared Function UsedMegabytesUnit() As String
            Return NameOf(UsedMegabytesUnit)
        End Function
        Public Shared Function UserFormat() As String
            Return NameOf(UserFormat)
        End Function
        Public Shared Function UserNameColumn() As String
            Return "SourceUserColumn" ' data: the history grid's column name (MainForm.Designer.vb)
        End Function
        Public Shared Function UserType() As String
            Return NameOf(UserType)
        End Function
        Public Shared Function VerifyColumnFormat() As String
            Return NameOf(VerifyColumnFormat)
        End Function
        Public Shared Function VerifyColumnType() As String
            Return NameOf(VerifyColumnType)
        End Function
        Public Shared Function ViewNameLabel() As String
            Return NameOf(ViewNameLabel)
        End Function
        Public Shared Function ViewNameLogPrefix() As String
            Return NameOf(ViewNameLogPrefix)
        End Function
        Public Shared Function WebUrlLabel() As String
            Return NameOf(WebUrlLabel)
        End Function
    End Class
End Namespace

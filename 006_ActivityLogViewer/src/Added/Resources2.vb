' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace Tasks
    Friend NotInheritable Class Resources2
        Public Shared Function Action01() As String
            Return NameOf(Action01)
        End Function
        Public Shared Function Action02() As String
            Return NameOf(Action02)
        End Function
        Public Shared Function Action03() As String
            Return NameOf(Action03)
        End Function
        Public Shared Function Action04() As String
            Return NameOf(Action04)
        End Function
        Public Shared Function Action04Argument() As String
            Return NameOf(Action04Argument)
        End Function
        Public Shared Function Action05() As String
            Return NameOf(Action05)
        End Function
        Public Shared Function Action06() As String
            Return NameOf(Action06)
        End Function
        Public Shared Function Action07() As String
            Return NameOf(Action07)
        End Function
        Public Shared Function Action08() As String
            Return NameOf(Action08)
        End Function
        Public Shared Function Action09() As String
            Return NameOf(Action09)
        End Function
        Public Shared Function Action10() As String
            Return NameOf(Action10)
        End Function
        Public Shared Function Action11() As String
            Return NameOf(Action11)
        End Function
        Public Shared Function Action12() As String
            Return NameOf(Action12)
        End Function
        Public Shared Function Action13() As String
            Return NameOf(Action13)
        End Function
        Public Shared Function Action14() As String
            Return NameOf(Action14)
        End Function
        Public Shared Function AdvancedModeIconName() As String
            Return NameOf(AdvancedModeIconName)
        End Function
        Public Shared Function AppDataMethodName() As String
            Return NameOf(AppDataMethodName)
        End Function
        Public Shared Function ApplicationTitle() As String
            Return NameOf(ApplicationTitle)
        End Function
        Public Shared Function ApplyProductInfoContext() As String
            Return NameOf(ApplyProductInfoContext)
        End Function
        Public Shared Function BannerLabelName() As String
            Return NameOf(BannerLabelName)
        End Function
        Public Shared Function BannerLabelTextKey() As String
            Return NameOf(BannerLabelTextKey)
        End Function
        Public Shared Function BannerPanelName() As String
            Return NameOf(BannerPanelName)
        End Function
        Public Shared Function BuildExportSummaryMethodName() As String
            Return NameOf(BuildExportSummaryMethodName)
        End Function
        Public Shared Function CellBeginEditError() As String
            Return NameOf(CellBeginEditError)
        End Function
        Public Shared Function CellClickError() As String
            Return NameOf(CellClickError)
        End Function
        Public Shared Function CellEndEditError() As String
            Return NameOf(CellEndEditError)
        End Function
        Public Shared Function CheckEvaluationMethodName() As String
            Return NameOf(CheckEvaluationMethodName)
        End Function
        Public Shared Function ClosingContext() As String
            Return NameOf(ClosingContext)
        End Function
        Public Shared Function ClosingStatusText() As String
            Return NameOf(ClosingStatusText)
        End Function
        Public Shared Function ColumnsReadOnlyError() As String
            Return NameOf(ColumnsReadOnlyError)
        End Function
        Public Shared Function ContainerPanelName() As String
            Return NameOf(ContainerPanelName)
        End Function
        Public Shared Function CountFormat() As String
            Return NameOf(CountFormat)
        End Function
        Public Shared Function CountSeparator() As String
            Return NameOf(CountSeparator)
        End Function
        Public Shared Function CountedTaskType() As String
            Return NameOf(CountedTaskType)
        End Function
        Public Shared Function CreateButtonName() As String
            Return NameOf(CreateButtonName)
        End Function
        Public Shared Function CreateButtonText() As String
            Return NameOf(CreateButtonText)
        End Function
        Public Shared Function CreateDescriptionLabelName() As String
            Return NameOf(CreateDescriptionLabelName)
        End Function
        Public Shared Function CreateDescriptionText() As String
            Return NameOf(CreateDescriptionText)
        End Function
        Public Shared Function CreateOptionsGroupName() As String
            Return NameOf(CreateOptionsGroupName)
        End Function
        Public Shared Function CreateOptionsHeaderLabelName() As String
            Return NameOf(CreateOptionsHeaderLabelName)
        End Function
        Public Shared Function CreateOptionsHeaderText() As String
            Return NameOf(CreateOptionsHeaderText)
        End Function
        Public Shared Function CreateTaskDescription1() As String
            Return NameOf(CreateTaskDescription1)
        End Function
        Public Shared Function CreateTaskDescription2() As String
            Return NameOf(CreateTaskDescription2)
        End Function
        Public Shared Function CreateTaskDescription3() As String
            Return NameOf(CreateTaskDescription3)
        End Function
        Public Shared Function CreateTaskType() As String
            Return NameOf(CreateTaskType)
        End Function
        Public Shared Function DataFileName() As String
            Return NameOf(DataFileName)
        End Function
        Public Shared Function DeleteTempFolderMethodName() As String
            Return NameOf(DeleteTempFolderMethodName)
        End Function
        Public Shared Function DeletingTempStatusText() As String
            Return NameOf(DeletingTempStatusText)
        End Function
        Public Shared Function DomainSeparator() As String
            Return NameOf(DomainSeparator)
        End Function
        Public Shared Function DurationFormat() As String
            Return NameOf(DurationFormat)
        End Function
        Public Shared Function DurationWithDaysFormat() As String
            Return NameOf(DurationWithDaysFormat)
        End Function
        Public Shared Function EditButtonName() As String
            Return NameOf(EditButtonName)
        End Function
        Public Shared Function EditButtonText() As String
            Return NameOf(EditButtonText)
        End Function
        Public Shared Function EditDescriptionLabelName() As String
            Return NameOf(EditDescriptionLabelName)
        End Function
        Public Shared Function EditDescriptionText() As String
            Return NameOf(EditDescriptionText)
        End Function
        Public Shared Function EditOptionsGroupName() As String
            Return NameOf(EditOptionsGroupName)
        End Function
        Public Shared Function EditOptionsHeaderLabelName() As String
            Return NameOf(EditOptionsHeaderLabelName)
        End Function
        Public Shared Function EditOptionsHeaderText() As String
            Return NameOf(EditOptionsHeaderText)
        End Function
        Public Shared Function EditTaskDescription1() As String
            Return NameOf(EditTaskDescription1)
        End Function
        Public Shared Function EditTaskDescription2() As String
            Return NameOf(EditTaskDescription2)
        End Function
        Public Shared Function EditTaskType() As String
            Return NameOf(EditTaskType)
        End Function
        Public Shared Function ElapsedTimeColumnName() As String
            Return NameOf(ElapsedTimeColumnName)
        End Function
        Public Shared Function EndEditError() As String
            Return NameOf(EndEditError)
        End Function
        Public Shared Function EndTimeColumnName() As String
            Return NameOf(EndTimeColumnName)
        End Function
        Public Shared Function ErrorCaption() As String
            Return NameOf(ErrorCaption)
        End Function
        Public Shared Function EvaluationTitleSuffix() As String
            Return NameOf(EvaluationTitleSuffix)
        End Function
        Public Shared Function ExpandProcess() As String
            Return NameOf(ExpandProcess)
        End Function
        Public Shared Function ExportTaskName() As String
            Return NameOf(ExportTaskName)
        End Function
        Public Shared Function ExportedType() As String
            Return NameOf(ExportedType)
        End Function
        Public Shared Function FailedStatusText() As String
            Return NameOf(FailedStatusText)
        End Function
        Public Shared Function FileCheckTaskType() As String
            Return NameOf(FileCheckTaskType)
        End Function
        Public Shared Function FirstRetryTaskType() As String
            Return NameOf(FirstRetryTaskType)
        End Function
        Public Shared Function FolderNameColumn() As String
            Return NameOf(FolderNameColumn)
        End Function
        Public Shared Function FontName() As String
            Return NameOf(FontName)
        End Function
        Public Shared Function FormEventContext() As String
            Return NameOf(FormEventContext)
        End Function
        Public Shared Function FourthTaskPrefix() As String
            Return NameOf(FourthTaskPrefix)
        End Function
        Public Shared Function GridCellClickMethodName() As String
            Return NameOf(GridCellClickMethodName)
        End Function
        Public Shared Function GridDataErrorMethodName() As String
            Return NameOf(GridDataErrorMethodName)
        End Function
        Public Shared Function GridRowChangedMethodName() As String
            Return NameOf(GridRowChangedMethodName)
        End Function
        Public Shared Function HelpAction() As String
            Return NameOf(HelpAction)
        End Function
        Public Shared Function HelpTopic() As String
            Return NameOf(HelpTopic)
        End Function
        Public Shared Function HistoryLogFileName() As String
            Return NameOf(HistoryLogFileName)
        End Function
        Public Shared Function HistorySortOrder() As String
            Return NameOf(HistorySortOrder)
        End Function
        Public Shared Function IconColumn() As String
            Return NameOf(IconColumn)
        End Function
        Public Shared Function ImportBeginColumn() As String
            Return NameOf(ImportBeginColumn)
        End Function
        Public Shared Function ImportEndColumn() As String
            Return NameOf(ImportEndColumn)
        End Function
        Public Shared Function ImportLogModuleName() As String
            Return NameOf(ImportLogModuleName)
        End Function
        Public Shared Function ImportStatisticsMethodName() As String
            Return NameOf(ImportStatisticsMethodName)
        End Function
        Public Shared Function ImportStatusColumn() As String
            Return NameOf(ImportStatusColumn)
        End Function
        Public Shared Function ImportSucceededColumn() As String
            Return NameOf(ImportSucceededColumn)
        End Function
        Public Shared Function ImportedType() As String
            Return NameOf(ImportedType)
        End Function
        Public Shared Function InfoColumnName() As String
            Return NameOf(InfoColumnName)
        End Function
        Public Shared Function KeyDownError() As String
            Return NameOf(KeyDownError)
        End Function
        Public Shared Function LoadLayoutError() As String
            Return NameOf(LoadLayoutError)
        End Function
        Public Shared Function LoadTaskRowsContext() As String
            Return NameOf(LoadTaskRowsContext)
        End Function
        Public Shared Function LoadingTasksStatus() As String
            Return NameOf(LoadingTasksStatus)
        End Function
        Public Shared Function LogCountFileSuffix() As String
            Return NameOf(LogCountFileSuffix)
        End Function
        Public Shared Function LogModuleName() As String
            Return NameOf(LogModuleName)
        End Function
        Public Shared Function LogSource() As String
            Return NameOf(LogSource)
        End Function
        Public Shared Function LogSourceName() As String
            Return NameOf(LogSourceName)
        End Function
        Public Shared Function ManagementTaskKeyword() As String
            Return NameOf(ManagementTaskKeyword)
        End Function
        Public Shared Function MultipleTasksRunningMessage() As String
            Return NameOf(MultipleTasksRunningMessage)
        End Function
        Public Shared Function NameColumn() As String
            Return NameOf(NameColumn)
        End Function
        Public Shared Function NotAvailableText() As String
            Return NameOf(NotAvailableText)
        End Function
        Public Shared Function NotifyServiceShutdownMethodName() As String
            Return NameOf(NotifyServiceShutdownMethodName)
        End Function
        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Public Shared Function PipeAddressFormat() As String
            Return NameOf(PipeAddressFormat)
        End Function
        Public Shared Function PrimaryTaskPrefix() As String
            Return NameOf(PrimaryTaskPrefix)
        End Function
        Public Shared Function ProductFullName() As String
            Return NameOf(ProductFullName)
        End Function
        Public Shared Function ProductVersion() As String
            Return NameOf(ProductVersion)
        End Function
        Public Shared Function ReadyStatusText() As String
            Return NameOf(ReadyStatusText)
        End Function
        Public Shared Function RefreshAction() As String
            Return NameOf(RefreshAction)
        End Function
        Public Shared Function RefreshStatusContext() As String
            Return NameOf(RefreshStatusContext)
        End Function
        Public Shared Function RemarksColumnName() As String
            Return NameOf(RemarksColumnName)
        End Function
        Public Shared Function ResizeError() As String
            Return NameOf(ResizeError)
        End Function
        Public Shared Function RetryColumnName() As String
            Return NameOf(RetryColumnName)
        End Function
        Public Shared Function RetryCountFileSuffix() As String
            Return NameOf(RetryCountFileSuffix)
        End Function
        Public Shared Function RetryableTaskType() As String
            Return NameOf(RetryableTaskType)
        End Function
        Public Shared Function RowErrorText() As String
            Return NameOf(RowErrorText)
        End Function
        Public Shared Function RowSelectingError() As String
            Return NameOf(RowSelectingError)
        End Function
        Public Shared Function RowSelectionError() As String
            Return NameOf(RowSelectionError)
        End Function
        Public Shared Function RunningStatusText() As String
            Return NameOf(RunningStatusText)
        End Function
        Public Shared Function SecondRetryTaskType() As String
            Return NameOf(SecondRetryTaskType)
        End Function
        Public Shared Function SecondaryTaskPrefix() As String
            Return NameOf(SecondaryTaskPrefix)
        End Function
        Public Shared Function ServiceLogModuleName() As String
            Return NameOf(ServiceLogModuleName)
        End Function
        Public Shared Function ShowStatusFormMethodName() As String
            Return NameOf(ShowStatusFormMethodName)
        End Function
        Public Shared Function ShutdownStatusText() As String
            Return NameOf(ShutdownStatusText)
        End Function
        Public Shared Function SingleTaskRunningMessage() As String
            Return NameOf(SingleTaskRunningMessage)
        End Function
        Public Shared Function SizeSeparator() As String
            Return NameOf(SizeSeparator)
        End Function
        Public Shared Function SortColumnName() As String
            Return NameOf(SortColumnName)
        End Function
        Public Shared Function SortProcessName() As String
            Return NameOf(SortProcessName)
        End Function
        Public Shared Function SourceColumnName() As String
            Return NameOf(SourceColumnName)
        End Function
        ' The history filter's start: the source column that the task list reads, then the comparison that the
        ' quoted task name follows.
        Public Shared Function SourceFilterPrefix() As String
            Return SourceColumnName() & " = "
        End Function
        Public Shared Function SourcePrefixText() As String
            Return NameOf(SourcePrefixText)
        End Function
        Public Shared Function StartTimeColumnName() As String
            Return NameOf(StartTimeColumnName)
        End Function
        Public Shared Function StatisticsErrorText() As String
            Return NameOf(StatisticsErrorText)
        End Function
        Public Shared Function StatusColumnName() As String
            Return NameOf(StatusColumnName)
        End Function
        Public Shared Function StatusViewerKey() As String
            Return NameOf(StatusViewerKey)
        End Function
        Public Shared Function StopText() As String
            Return NameOf(StopText)
        End Function
        Public Shared Function StoppableStatusText() As String
            Return NameOf(StoppableStatusText)
        End Function
        Public Shared Function TaskFileSuffix() As String
            Return NameOf(TaskFileSuffix)
        End Function
        Public Shared Function TaskOptionPanelName() As String
            Return NameOf(TaskOptionPanelName)
        End Function
        Public Shared Function TaskTypeColumn() As String
            Return NameOf(TaskTypeColumn)
        End Function
        Public Shared Function TaskTypeDialogName() As String
            Return NameOf(TaskTypeDialogName)
        End Function
        Public Shared Function TaskTypeDialogTitle() As String
            Return NameOf(TaskTypeDialogTitle)
        End Function
        Public Shared Function TaskTypeImageListStreamKey() As String
            Return NameOf(TaskTypeImageListStreamKey)
        End Function
        Public Shared Function ThirdRetryTaskType() As String
            Return NameOf(ThirdRetryTaskType)
        End Function
        Public Shared Function ThirdTaskPrefix() As String
            Return NameOf(ThirdTaskPrefix)
        End Function
        Public Shared Function UnlockColumnName() As String
            Return NameOf(UnlockColumnName)
        End Function
        Public Shared Function UpdatedLogFileName() As String
            Return NameOf(UpdatedLogFileName)
        End Function
        Public Shared Function UsageLimitText() As String
            Return NameOf(UsageLimitText)
        End Function
        Public Shared Function ViewDetailsAction() As String
            Return NameOf(ViewDetailsAction)
        End Function
        Public Shared Function ViewDetailsColumnName() As String
            Return NameOf(ViewDetailsColumnName)
        End Function
        Public Shared Function ZeroCountText() As String
            Return NameOf(ZeroCountText)
        End Function
        Public Shared Function ZeroSizeText() As String
            Return NameOf(ZeroSizeText)
        End Function
        Public Shared Function aap() As String
            Return NameOf(aap)
        End Function
        Public Shared Function aar() As String
            Return NameOf(aar)
        End Function
        Public Shared Function abs() As String
            Return NameOf(abs)
        End Function
        Public Shared Function abt() As String
            Return NameOf(abt)
        End Function
        Public Shared Function aby() As String
            Return NameOf(aby)
        End Function
        Public Shared Function abz() As String
            Return NameOf(abz)
        End Function
        Public Shared Function aca() As String
            Return NameOf(aca)
        End Function
        Public Shared Function acb() As String
            Return NameOf(acb)
        End Function
        Public Shared Function acc() As String
            Return NameOf(acc)
        End Function
        Public Shared Function acv() As String
            Return NameOf(acv)
        End Function
        Public Shared Function acw() As String
            Return NameOf(acw)
        End Function
        Public Shared Function acx() As String
            Return NameOf(acx)
        End Function
        Public Shared Function acy() As String
            Return NameOf(acy)
        End Function
        Public Shared Function afa() As String
            Return NameOf(afa)
        End Function
        Public Shared Function ags() As String
            Return NameOf(ags)
        End Function
        Public Shared Function agt() As String
            Return NameOf(agt)
        End Function
        Public Shared Function agv() As String
            Return NameOf(agv)
        End Function
        Public Shared Function agw() As String
            Return NameOf(agw)
        End Function
        Public Shared Function agx() As String
            Return NameOf(agx)
        End Function
        Public Shared Function agy() As String
            Return NameOf(agy)
        End Function
        Public Shared Function ahb() As String
            Return NameOf(ahb)
        End Function
        Public Shared Function ahc() As String
            Return NameOf(ahc)
        End Function
        Public Shared Function ahd() As String
            Return NameOf(ahd)
        End Function
        Public Shared Function ahf() As String
            Return NameOf(ahf)
        End Function
        Public Shared Function aiq() As String
            Return NameOf(aiq)
        End Function
        Public Shared Function ajn() As String
            Return NameOf(ajn)
        End Function
        Public Shared Function akx() As String
            Return NameOf(akx)
        End Function
        Public Shared Function aky() As String
            Return NameOf(aky)
        End Function
        Public Shared Function ala() As String
            Return NameOf(ala)
        End Function
        Public Shared Function alb() As String
            Return NameOf(alb)
        End Function
        Public Shared Function alc() As String
            Return NameOf(alc)
        End Function
        Public Shared Function ald() As String
            Return NameOf(ald)
        End Function
        Public Shared Function ale() As String
            Return NameOf(ale)
        End Function
        Public Shared Function alf() As String
            Return NameOf(alf)
        End Function
        Public Shared Function alg() As String
            Return NameOf(alg)
        End Function
        Public Shared Function alj() As String
            Return NameOf(alj)
        End Function
        Public Shared Function all() As String
            Return NameOf(all)
        End Function
        Public Shared Function alm() As String
            Return NameOf(alm)
        End Function
        Public Shared Function aln() As String
            Return NameOf(aln)
        End Function
        Public Shared Function alo() As String
            Return NameOf(alo)
        End Function
        Public Shared Function alp() As String
            Return NameOf(alp)
        End Function
        Public Shared Function alq() As String
            Return NameOf(alq)
        End Function
        Public Shared Function alr() As String
            Return NameOf(alr)
        End Function
        Public Shared Function als() As String
            Return NameOf(als)
        End Function
        Public Shared Function alt() As String
            Return NameOf(alt)
        End Function
        Public Shared Function alx() As String
            Return NameOf(alx)
        End Function
        Public Shared Function aly() As String
            Return NameOf(aly)
        End Function
        Public Shared Function ann() As String
            Return NameOf(ann)
        End Function
        Public Shared Function ant() As String
            Return NameOf(ant)
        End Function
        Public Shared Function anv() As String
            Return NameOf(anv)
        End Function
        Public Shared Function anw() As String
            Return NameOf(anw)
        End Function
        Public Shared Function aon() As String
            Return NameOf(aon)
        End Function
        Public Shared Function aoo() As String
            Return NameOf(aoo)
        End Function
        Public Shared Function aop() As String
            Return NameOf(aop)
        End Function
        Public Shared Function aoq() As String
            Return NameOf(aoq)
        End Function
        Public Shared Function aor() As String
            Return NameOf(aor)
        End Function
        Public Shared Function aos() As String
            Return NameOf(aos)
        End Function
        Public Shared Function aot() As String
            Return NameOf(aot)
        End Function
        Public Shared Function aou() As String
            Return NameOf(aou)
        End Function
        Public Shared Function aov() As String
            Return NameOf(aov)
        End Function
        Public Shared Function aow() As String
            Return NameOf(aow)
        End Function
        Public Shared Function aox() As String
            Return NameOf(aox)
        End Function
        Public Shared Function aoy() As String
            Return NameOf(aoy)
        End Function
        Public Shared Function aoz() As String
            Return NameOf(aoz)
        End Function
        Public Shared Function ape() As String
            Return NameOf(ape)
        End Function
        Public Shared Function api() As String
            Return NameOf(api)
        End Function
        Public Shared Function apm() As String
            Return NameOf(apm)
        End Function
        Public Shared Function apn() As String
            Return NameOf(apn)
        End Function
        Public Shared Function aqe() As String
            Return NameOf(aqe)
        End Function
        Public Shared Function aqf() As String
            Return NameOf(aqf)
        End Function
        Public Shared Function aqg() As String
            Return NameOf(aqg)
        End Function
        Public Shared Function aqh() As String
            Return NameOf(aqh)
        End Function
        Public Shared Function aqi() As String
            Return NameOf(aqi)
        End Function
        Public Shared Function aqj() As String
            Return NameOf(aqj)
        End Function
        Public Shared Function aqk() As String
            Return NameOf(aqk)
        End Function
        Public Shared Function aql() As String
            Return NameOf(aql)
        End Function
        Public Shared Function aqm() As String
            Return NameOf(aqm)
        End Function
        Public Shared Function aqn() As String
            Return NameOf(aqn)
        End Function
        Public Shared Function jsImportBatchTable() As String
            Return NameOf(jsImportBatchTable)
        End Function
        Public Shared Function jsImportBatchTable1() As String
            Return NameOf(jsImportBatchTable1)
        End Function
        Public Shared Function jsImportDefinitionTable() As String
            Return NameOf(jsImportDefinitionTable)
        End Function
        Public Shared Function jsImportDefinitionTable1() As String
            Return NameOf(jsImportDefinitionTable1)
        End Function
        Public Shared Function jsImportLookupTable() As String
            Return NameOf(jsImportLookupTable)
        End Function
        Public Shared Function jsImportLookupTable1() As String
            Return NameOf(jsImportLookupTable1)
        End Function
        Public Shared Function jsImportLookupbatchTable() As String
            Return NameOf(jsImportLookupbatchTable)
        End Function
        Public Shared Function jsImportLookupbatchTable1() As String
            Return NameOf(jsImportLookupbatchTable1)
        End Function
        Public Shared Function jsImportLookupdataTable() As String
            Return NameOf(jsImportLookupdataTable)
        End Function
        Public Shared Function jsImportLookupdataTable1() As String
            Return NameOf(jsImportLookupdataTable1)
        End Function
        Public Shared Function jsImportMetadataTable() As String
            Return NameOf(jsImportMetadataTable)
        End Function
        Public Shared Function jsImportMetadataTable1() As String
            Return NameOf(jsImportMetadataTable1)
        End Function
        Public Shared Function jsImportSourceTable() As String
            Return NameOf(jsImportSourceTable)
        End Function
        Public Shared Function jsImportSourceTable1() As String
            Return NameOf(jsImportSourceTable1)
        End Function
        Public Shared Function jsMergeTaskHistory() As String
            Return NameOf(jsMergeTaskHistory)
        End Function
        Public Shared Function jsShowTraceDataTable() As String
            Return NameOf(jsShowTraceDataTable)
        End Function
        Public Shared Function strAboutBlank() As String
            Return NameOf(strAboutBlank)
        End Function
        Public Shared Function strConstHTMLTaskDetailsbrowserNavigatingLogEntryName() As String
            Return NameOf(strConstHTMLTaskDetailsbrowserNavigatingLogEntryName)
        End Function
        Public Shared Function strConstInitializeTaskDetailsTabLogEntryName() As String
            Return NameOf(strConstInitializeTaskDetailsTabLogEntryName)
        End Function
        Public Shared Function strConstMainLogCategoryName() As String
            Return NameOf(strConstMainLogCategoryName)
        End Function
        Public Shared Function strDefaultFields() As String
            Return NameOf(strDefaultFields)
        End Function
        Public Shared Function strDesignFileType() As String
            Return NameOf(strDesignFileType)
        End Function
        Public Shared Function strExcelFileType() As String
            Return NameOf(strExcelFileType)
        End Function
        Public Shared Function strFileDoesNotExists() As String
            Return NameOf(strFileDoesNotExists)
        End Function
        Public Shared Function strFontName() As String
            Return NameOf(strFontName)
        End Function
        Public Shared Function strHTMLFileType() As String
            Return NameOf(strHTMLFileType)
        End Function
        Public Shared Function strHash() As String
            Return NameOf(strHash)
        End Function
        Public Shared Function strImportDataTitleText() As String
            Return NameOf(strImportDataTitleText)
        End Function
        Public Shared Function strImportDefinitionTitleText() As String
            Return NameOf(strImportDefinitionTitleText)
        End Function
        Public Shared Function strImportMetadataTitleText() As String
            Return NameOf(strImportMetadataTitleText)
        End Function
        Public Shared Function strLookUpTitleText() As String
            Return NameOf(strLookUpTitleText)
        End Function
        Public Shared Function strLookupFilterString() As String
            Return NameOf(strLookupFilterString)
        End Function
        Public Shared Function strLookupdataFilterString() As String
            Return NameOf(strLookupdataFilterString)
        End Function
        Public Shared Function strMergeHistoryTitleText() As String
            Return NameOf(strMergeHistoryTitleText)
        End Function
        Public Shared Function strTaskDetailsFormName() As String
            Return NameOf(strTaskDetailsFormName)
        End Function
        Public Shared Function strTaskDetailsFormText() As String
            Return NameOf(strTaskDetailsFormText)
        End Function
        Public Shared Function strTaskDetailsPanelName() As String
            Return NameOf(strTaskDetailsPanelName)
        End Function
        Public Shared Function strWaitDownload() As String
            Return NameOf(strWaitDownload)
        End Function
        Public Shared Function Ο() As String
            Return NameOf(Ο)
        End Function
        Public Shared Function γ() As String
            Return NameOf(γ)
        End Function
        Public Shared Function Ў() As String
            Return NameOf(Ў)
        End Function
        Public Shared Function У() As String
            Return NameOf(У)
        End Function
    End Class
End Namespace

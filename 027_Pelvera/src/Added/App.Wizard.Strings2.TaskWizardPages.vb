' The string table App.Wizard.Strings2 (hidden in the other version; no file holds it) as the task wizard's pages
' (App/Credentials FillInFieldPage = TaskPage, ImportSourcePage2 = SourcePage, and the pages of their twin
' navigator set PageSets/DocumentSourceWizard) call it: each member returns its own
' name as a placeholder.
Namespace App.Wizard
    Partial Friend NotInheritable Class Strings2

        Public Shared Function [AboutToFillValues]() As String
            Return NameOf([AboutToFillValues])
        End Function
        Public Shared Function [AmountColumn]() As String
            Return NameOf([AmountColumn])
        End Function
        Public Shared Function [AudCatStr]() As String
            Return NameOf([AudCatStr])
        End Function
        Public Shared Function [AuditFilterPeriodFormat]() As String
            Return NameOf([AuditFilterPeriodFormat])
        End Function
        Public Shared Function [BrowseLogCategory]() As String
            Return NameOf([BrowseLogCategory])
        End Function
        Public Shared Function [BrowseLogSource]() As String
            Return NameOf([BrowseLogSource])
        End Function
        Public Shared Function [CSVWriterDATAFile]() As String
            Return NameOf([CSVWriterDATAFile])
        End Function
        Public Shared Function [ClearSourceText]() As String
            Return NameOf([ClearSourceText])
        End Function
        Public Shared Function [ClickOnImportFromDocument]() As String
            Return NameOf([ClickOnImportFromDocument])
        End Function
        Public Shared Function [ConnectionStringEnd]() As String
            Return NameOf([ConnectionStringEnd])
        End Function
        Public Shared Function [ConnectionStringStart]() As String
            Return NameOf([ConnectionStringStart])
        End Function
        Public Shared Function [DateDurationType]() As String
            Return NameOf([DateDurationType])
        End Function
        Public Shared Function [DefaultAmount]() As String
            Return NameOf([DefaultAmount])
        End Function
        Public Shared Function [DefaultFileRequired]() As String
            Return NameOf([DefaultFileRequired])
        End Function
        Public Shared Function [DockTemplateXml]() As String
            Return NameOf([DockTemplateXml])
        End Function
        Public Shared Function [DownloadedTasksFileName]() As String
            Return NameOf([DownloadedTasksFileName])
        End Function
        Public Shared Function [DurationAndText]() As String
            Return NameOf([DurationAndText])
        End Function
        Public Shared Function [DurationColumn]() As String
            Return NameOf([DurationColumn])
        End Function
        Public Shared Function [DurationFromText]() As String
            Return NameOf([DurationFromText])
        End Function
        Public Shared Function [DurationOffsetText]() As String
            Return NameOf([DurationOffsetText])
        End Function
        Public Shared Function [DurationSecondUnitText]() As String
            Return NameOf([DurationSecondUnitText])
        End Function
        Public Shared Function [DurationSingleUnitText]() As String
            Return NameOf([DurationSingleUnitText])
        End Function
        Public Shared Function [DurationToText]() As String
            Return NameOf([DurationToText])
        End Function
        Public Shared Function [DurationTypeColumn]() As String
            Return NameOf([DurationTypeColumn])
        End Function
        Public Shared Function [DurationUnitText]() As String
            Return NameOf([DurationUnitText])
        End Function
        Public Shared Function [DurationWithText]() As String
            Return NameOf([DurationWithText])
        End Function
        Public Shared Function [EditTemplateText]() As String
            Return NameOf([EditTemplateText])
        End Function
        Public Shared Function [ExcelExtension]() As String
            Return NameOf([ExcelExtension])
        End Function
        Public Shared Function [ExcelOpenXmlExtension]() As String
            Return NameOf([ExcelOpenXmlExtension])
        End Function
        Public Shared Function [ExcelWriterDataFile]() As String
            Return NameOf([ExcelWriterDataFile])
        End Function
        Public Shared Function [FFNotDefine]() As String
            Return NameOf([FFNotDefine])
        End Function
        Public Shared Function [FileLabelText]() As String
            Return NameOf([FileLabelText])
        End Function
        Public Shared Function [FileRequired]() As String
            Return NameOf([FileRequired])
        End Function
        Public Shared Function [FillInTempxml]() As String
            Return NameOf([FillInTempxml])
        End Function
        Public Shared Function [FillTaskDetailsLogTitle]() As String
            Return NameOf([FillTaskDetailsLogTitle])
        End Function
        Public Shared Function [FillTaskSourceLogTitle]() As String
            Return NameOf([FillTaskSourceLogTitle])
        End Function
        Public Shared Function [FillinModel]() As String
            Return NameOf([FillinModel])
        End Function
        Public Shared Function [FilterEnd]() As String
            Return NameOf([FilterEnd])
        End Function
        Public Shared Function [FromToDataExcelExtract]() As String
            Return NameOf([FromToDataExcelExtract])
        End Function
        Public Shared Function [FromToDataInDocument]() As String
            Return NameOf([FromToDataInDocument])
        End Function
        Public Shared Function [GetTaskDurationLogTitle]() As String
            Return NameOf([GetTaskDurationLogTitle])
        End Function
        Public Shared Function [IdColumn]() As String
            Return NameOf([IdColumn])
        End Function
        Public Shared Function [ImportODCFromExcel]() As String
            Return NameOf([ImportODCFromExcel])
        End Function
        Public Shared Function [LoadMetadataTasksLogTitle]() As String
            Return NameOf([LoadMetadataTasksLogTitle])
        End Function
        Public Shared Function [LoadSourceTasksLogTitle]() As String
            Return NameOf([LoadSourceTasksLogTitle])
        End Function
        Public Shared Function [LoadTasksMessageId]() As String
            Return NameOf([LoadTasksMessageId])
        End Function
        Public Shared Function [LoadingData]() As String
            Return NameOf([LoadingData])
        End Function
        Public Shared Function [LogSource]() As String
            Return NameOf([LogSource])
        End Function
        Public Shared Function [MacroWriterDataFile]() As String
            Return NameOf([MacroWriterDataFile])
        End Function
        Public Shared Function [MetadataFieldsMultiLevel]() As String
            Return NameOf([MetadataFieldsMultiLevel])
        End Function
        Public Shared Function [MetadataFieldsSingleLevel]() As String
            Return NameOf([MetadataFieldsSingleLevel])
        End Function
        Public Shared Function [MetadataPropertyNameColumn]() As String
            Return NameOf([MetadataPropertyNameColumn])
        End Function
        Public Shared Function [MetadataSubPropertyNameColumn]() As String
            Return NameOf([MetadataSubPropertyNameColumn])
        End Function
        Public Shared Function [MultiLevelMetadataLogText]() As String
            Return NameOf([MultiLevelMetadataLogText])
        End Function
        Public Shared Function [NamedJobTaskType]() As String
            Return NameOf([NamedJobTaskType])
        End Function
        Public Shared Function [NewListItem]() As String
            Return NameOf([NewListItem])
        End Function
        Public Shared Function [NoDurationText]() As String
            Return NameOf([NoDurationText])
        End Function
        Public Shared Function [NoMetadataTasksMessage]() As String
            Return NameOf([NoMetadataTasksMessage])
        End Function
        Public Shared Function [NoSourceTasksMessage]() As String
            Return NameOf([NoSourceTasksMessage])
        End Function
        Public Shared Function [NotAvailableText]() As String
            Return NameOf([NotAvailableText])
        End Function
        Public Shared Function [OriginalValueColumn]() As String
            Return NameOf([OriginalValueColumn])
        End Function
        Public Shared Function [PLGTEMPLATE]() As String
            Return NameOf([PLGTEMPLATE])
        End Function
        Public Shared Function [PageResourceKey]() As String
            Return NameOf([PageResourceKey])
        End Function
        Public Shared Function [PageTitle]() As String
            Return NameOf([PageTitle])
        End Function
        Public Shared Function [PropertyNameColumn]() As String
            Return NameOf([PropertyNameColumn])
        End Function
        Public Shared Function [PropertyNameFilterJoin]() As String
            Return NameOf([PropertyNameFilterJoin])
        End Function
        Public Shared Function [PropertyNameFilterPart]() As String
            Return NameOf([PropertyNameFilterPart])
        End Function
        Public Shared Function [PropertyNameFilterStart]() As String
            Return NameOf([PropertyNameFilterStart])
        End Function
        Public Shared Function [SecondValueColumn]() As String
            Return NameOf([SecondValueColumn])
        End Function
        Public Shared Function [SelectSourceTasksQuery]() As String
            Return NameOf([SelectSourceTasksQuery])
        End Function
        Public Shared Function [SelectTaskDetailsQuery]() As String
            Return NameOf([SelectTaskDetailsQuery])
        End Function
        Public Shared Function [SelectTaskDurationQuery]() As String
            Return NameOf([SelectTaskDurationQuery])
        End Function
        Public Shared Function [SelectTaskSourceQuery]() As String
            Return NameOf([SelectTaskSourceQuery])
        End Function
        Public Shared Function [ShowValues]() As String
            Return NameOf([ShowValues])
        End Function
        Public Shared Function [SingleLevelMetadataLogText]() As String
            Return NameOf([SingleLevelMetadataLogText])
        End Function
        Public Shared Function [SingleLevelTaskType]() As String
            Return NameOf([SingleLevelTaskType])
        End Function
        Public Shared Function [SingleLevelTaskTypeAlternate]() As String
            Return NameOf([SingleLevelTaskTypeAlternate])
        End Function
        Public Shared Function [SourceFieldsMultiLevel]() As String
            Return NameOf([SourceFieldsMultiLevel])
        End Function
        Public Shared Function [SourceFieldsSingleLevel]() As String
            Return NameOf([SourceFieldsSingleLevel])
        End Function
        Public Shared Function [SourceTitleText]() As String
            Return NameOf([SourceTitleText])
        End Function
        Public Shared Function [StartValueColumn]() As String
            Return NameOf([StartValueColumn])
        End Function
        Public Shared Function [SubPropertyNameColumn]() As String
            Return NameOf([SubPropertyNameColumn])
        End Function
        Public Shared Function [SubPropertyNameFilterPart]() As String
            Return NameOf([SubPropertyNameFilterPart])
        End Function
        Public Shared Function [SubPropertyNameFilterStart]() As String
            Return NameOf([SubPropertyNameFilterStart])
        End Function
        Public Shared Function [TaskCategoryColumn]() As String
            Return NameOf([TaskCategoryColumn])
        End Function
        Public Shared Function [TaskNameColumn]() As String
            Return NameOf([TaskNameColumn])
        End Function
        Public Shared Function [TaskNameFilterStart]() As String
            Return NameOf([TaskNameFilterStart])
        End Function
        Public Shared Function [TaskOrderColumn]() As String
            Return NameOf([TaskOrderColumn])
        End Function
        Public Shared Function [TaskSequenceColumn]() As String
            Return NameOf([TaskSequenceColumn])
        End Function
        Public Shared Function [TasksFolderName]() As String
            Return NameOf([TasksFolderName])
        End Function
        Public Shared Function [TasksLibraryFileName]() As String
            Return NameOf([TasksLibraryFileName])
        End Function
        Public Shared Function [TypeListItem]() As String
            Return NameOf([TypeListItem])
        End Function
        Public Shared Function [UseDefaultFileText]() As String
            Return NameOf([UseDefaultFileText])
        End Function
        Public Shared Function [ValNeedToDefine]() As String
            Return NameOf([ValNeedToDefine])
        End Function
        Public Shared Function [ValidateTasksMessageId]() As String
            Return NameOf([ValidateTasksMessageId])
        End Function
        Public Shared Function [ValidationCaption]() As String
            Return NameOf([ValidationCaption])
        End Function
        Public Shared Function [ValueColumn]() As String
            Return NameOf([ValueColumn])
        End Function
        Public Shared Function [fillValCaption]() As String
            Return NameOf([fillValCaption])
        End Function

        Public Shared Function [AddSheetPrompt]() As String
            Return NameOf([AddSheetPrompt])
        End Function
        Public Shared Function [AddSheetTitle]() As String
            Return NameOf([AddSheetTitle])
        End Function
        Public Shared Function [AllColumnsSelectedMessage]() As String
            Return NameOf([AllColumnsSelectedMessage])
        End Function
        Public Shared Function [CrawlerDataSource]() As String
            Return NameOf([CrawlerDataSource])
        End Function
        Public Shared Function [CrawlerFileDialogTitle]() As String
            Return NameOf([CrawlerFileDialogTitle])
        End Function
        Public Shared Function [CrawlerSampleTextFile]() As String
            Return NameOf([CrawlerSampleTextFile])
        End Function
        Public Shared Function [CrawlerSampleTextResource]() As String
            Return NameOf([CrawlerSampleTextResource])
        End Function
        Public Shared Function [CrawlerSampleWorkbookFile]() As String
            Return NameOf([CrawlerSampleWorkbookFile])
        End Function
        Public Shared Function [CrawlerSampleWorkbookResource]() As String
            Return NameOf([CrawlerSampleWorkbookResource])
        End Function
        Public Shared Function [DefaultPageDescription]() As String
            Return NameOf([DefaultPageDescription])
        End Function
        Public Shared Function [ExcelFileDialogTitle]() As String
            Return NameOf([ExcelFileDialogTitle])
        End Function
        Public Shared Function [ExcelSampleTextFile]() As String
            Return NameOf([ExcelSampleTextFile])
        End Function
        Public Shared Function [ExcelSampleTextResource]() As String
            Return NameOf([ExcelSampleTextResource])
        End Function
        Public Shared Function [ExcelSampleWorkbookFile]() As String
            Return NameOf([ExcelSampleWorkbookFile])
        End Function
        Public Shared Function [ExcelSampleWorkbookResource]() As String
            Return NameOf([ExcelSampleWorkbookResource])
        End Function
        Public Shared Function [ExcelSource]() As String
            Return NameOf([ExcelSource])
        End Function
        Public Shared Function [ExistingItemsOption]() As String
            Return NameOf([ExistingItemsOption])
        End Function
        Public Shared Function [HelpTopicAnchor]() As String
            Return NameOf([HelpTopicAnchor])
        End Function
        Public Shared Function [HelpViewerArguments]() As String
            Return NameOf([HelpViewerArguments])
        End Function
        Public Shared Function [HelpViewerProgram]() As String
            Return NameOf([HelpViewerProgram])
        End Function
        Public Shared Function [ImportSourceDescription]() As String
            Return NameOf([ImportSourceDescription])
        End Function
        Public Shared Function [ImportSourcePageName]() As String
            Return NameOf([ImportSourcePageName])
        End Function
        Public Shared Function [ImportSourceTitle]() As String
            Return NameOf([ImportSourceTitle])
        End Function
        Public Shared Function [LogBrowseFile]() As String
            Return NameOf([LogBrowseFile])
        End Function
        Public Shared Function [LogModuleName]() As String
            Return NameOf([LogModuleName])
        End Function
        Public Shared Function [LogOpenSample]() As String
            Return NameOf([LogOpenSample])
        End Function
        Public Shared Function [LogSampleModule]() As String
            Return NameOf([LogSampleModule])
        End Function
        Public Shared Function [LogSelectSite]() As String
            Return NameOf([LogSelectSite])
        End Function
        Public Shared Function [LogSheetSelection]() As String
            Return NameOf([LogSheetSelection])
        End Function
        Public Shared Function [NoColumnsSelectedMessage]() As String
            Return NameOf([NoColumnsSelectedMessage])
        End Function
        Public Shared Function [NoFileOption]() As String
            Return NameOf([NoFileOption])
        End Function
        Public Shared Function [ReadingFileMessage]() As String
            Return NameOf([ReadingFileMessage])
        End Function
        Public Shared Function [ReplaceOption]() As String
            Return NameOf([ReplaceOption])
        End Function
        Public Shared Function [ReplaceSampleTextResource]() As String
            Return NameOf([ReplaceSampleTextResource])
        End Function
        Public Shared Function [ReplaceSampleWorkbookResource]() As String
            Return NameOf([ReplaceSampleWorkbookResource])
        End Function
        Public Shared Function [ReplaceVersionOption]() As String
            Return NameOf([ReplaceVersionOption])
        End Function
        Public Shared Function [RowsFoundSuffix]() As String
            Return NameOf([RowsFoundSuffix])
        End Function
        Public Shared Function [SampleFolderDateFormat]() As String
            Return NameOf([SampleFolderDateFormat])
        End Function
        Public Shared Function [SavedPasswordMask]() As String
            Return NameOf([SavedPasswordMask])
        End Function
        Public Shared Function [SavedPasswordTag]() As String
            Return NameOf([SavedPasswordTag])
        End Function
        Public Shared Function [SelectCrawlerFileMessage]() As String
            Return NameOf([SelectCrawlerFileMessage])
        End Function
        Public Shared Function [SelectExcelFileMessage]() As String
            Return NameOf([SelectExcelFileMessage])
        End Function
        Public Shared Function [ViewSampleToolTip]() As String
            Return NameOf([ViewSampleToolTip])
        End Function
        Public Shared Function [XlsExtension]() As String
            Return NameOf([XlsExtension])
        End Function
        Public Shared Function [XlsxExtension]() As String
            Return NameOf([XlsxExtension])
        End Function
        Public Shared Function [cog]() As String
            Return NameOf([cog])
        End Function
        Public Shared Function [cot]() As String
            Return NameOf([cot])
        End Function
        Public Shared Function [cqc]() As String
            Return NameOf([cqc])
        End Function
        Public Shared Function [daj]() As String
            Return NameOf([daj])
        End Function
        Public Shared Function [dbb]() As String
            Return NameOf([dbb])
        End Function
        Public Shared Function [dht]() As String
            Return NameOf([dht])
        End Function
        Public Shared Function [dhu]() As String
            Return NameOf([dhu])
        End Function
        Public Shared Function [die]() As String
            Return NameOf([die])
        End Function
        Public Shared Function [dif]() As String
            Return NameOf([dif])
        End Function
        Public Shared Function [dig]() As String
            Return NameOf([dig])
        End Function
        Public Shared Function [dih]() As String
            Return NameOf([dih])
        End Function
        Public Shared Function [dii]() As String
            Return NameOf([dii])
        End Function
        Public Shared Function [dij]() As String
            Return NameOf([dij])
        End Function
        Public Shared Function [dik]() As String
            Return NameOf([dik])
        End Function
        Public Shared Function [dil]() As String
            Return NameOf([dil])
        End Function
        Public Shared Function [din]() As String
            Return NameOf([din])
        End Function
        Public Shared Function [dio]() As String
            Return NameOf([dio])
        End Function
        Public Shared Function [dip]() As String
            Return NameOf([dip])
        End Function
        Public Shared Function [diq]() As String
            Return NameOf([diq])
        End Function
        Public Shared Function [dir]() As String
            Return NameOf([dir])
        End Function
        Public Shared Function [dis]() As String
            Return NameOf([dis])
        End Function
        Public Shared Function [dit]() As String
            Return NameOf([dit])
        End Function
        Public Shared Function [div]() As String
            Return NameOf([div])
        End Function
        Public Shared Function [diw]() As String
            Return NameOf([diw])
        End Function
        Public Shared Function [djb]() As String
            Return NameOf([djb])
        End Function
        Public Shared Function [djc]() As String
            Return NameOf([djc])
        End Function
        Public Shared Function [dje]() As String
            Return NameOf([dje])
        End Function
        Public Shared Function [djf]() As String
            Return NameOf([djf])
        End Function
        Public Shared Function [djg]() As String
            Return NameOf([djg])
        End Function
        Public Shared Function [djh]() As String
            Return NameOf([djh])
        End Function
        Public Shared Function [djt]() As String
            Return NameOf([djt])
        End Function
        Public Shared Function [dtg]() As String
            Return NameOf([dtg])
        End Function
        Public Shared Function [dwd]() As String
            Return NameOf([dwd])
        End Function
        Public Shared Function [dwe]() As String
            Return NameOf([dwe])
        End Function
        Public Shared Function [dwf]() As String
            Return NameOf([dwf])
        End Function
        Public Shared Function [dwg]() As String
            Return NameOf([dwg])
        End Function
        Public Shared Function [dwh]() As String
            Return NameOf([dwh])
        End Function
        Public Shared Function [dwi]() As String
            Return NameOf([dwi])
        End Function
        Public Shared Function [dwk]() As String
            Return NameOf([dwk])
        End Function
        Public Shared Function [ejo]() As String
            Return NameOf([ejo])
        End Function
        Public Shared Function [ekf]() As String
            Return NameOf([ekf])
        End Function
        Public Shared Function [ekx]() As String
            Return NameOf([ekx])
        End Function
        Public Shared Function [eky]() As String
            Return NameOf([eky])
        End Function
        Public Shared Function [ekz]() As String
            Return NameOf([ekz])
        End Function
        Public Shared Function [ela]() As String
            Return NameOf([ela])
        End Function
        Public Shared Function [elb]() As String
            Return NameOf([elb])
        End Function
        Public Shared Function [elc]() As String
            Return NameOf([elc])
        End Function
        Public Shared Function [eld]() As String
            Return NameOf([eld])
        End Function
        Public Shared Function [elv]() As String
            Return NameOf([elv])
        End Function
        Public Shared Function [elx]() As String
            Return NameOf([elx])
        End Function
        Public Shared Function [esq]() As String
            Return NameOf([esq])
        End Function
        Public Shared Function [esr]() As String
            Return NameOf([esr])
        End Function
        Public Shared Function [ess]() As String
            Return NameOf([ess])
        End Function
        Public Shared Function [est]() As String
            Return NameOf([est])
        End Function
        Public Shared Function [esu]() As String
            Return NameOf([esu])
        End Function
        Public Shared Function [esv]() As String
            Return NameOf([esv])
        End Function
        Public Shared Function [esw]() As String
            Return NameOf([esw])
        End Function
        Public Shared Function [esx]() As String
            Return NameOf([esx])
        End Function
        Public Shared Function [esy]() As String
            Return NameOf([esy])
        End Function
        Public Shared Function [esz]() As String
            Return NameOf([esz])
        End Function
        Public Shared Function [eta]() As String
            Return NameOf([eta])
        End Function
        Public Shared Function [etb]() As String
            Return NameOf([etb])
        End Function
        Public Shared Function [etc]() As String
            Return NameOf([etc])
        End Function
        Public Shared Function [etd]() As String
            Return NameOf([etd])
        End Function
        Public Shared Function [ete]() As String
            Return NameOf([ete])
        End Function
        Public Shared Function [etf]() As String
            Return NameOf([etf])
        End Function
        Public Shared Function [etg]() As String
            Return NameOf([etg])
        End Function
        Public Shared Function [eth]() As String
            Return NameOf([eth])
        End Function
        Public Shared Function [eti]() As String
            Return NameOf([eti])
        End Function
        Public Shared Function [etj]() As String
            Return NameOf([etj])
        End Function
        Public Shared Function [etk]() As String
            Return NameOf([etk])
        End Function
        Public Shared Function [etl]() As String
            Return NameOf([etl])
        End Function
        Public Shared Function [etm]() As String
            Return NameOf([etm])
        End Function
        Public Shared Function [etn]() As String
            Return NameOf([etn])
        End Function
        Public Shared Function [eto]() As String
            Return NameOf([eto])
        End Function
        Public Shared Function [etp]() As String
            Return NameOf([etp])
        End Function
        Public Shared Function [etq]() As String
            Return NameOf([etq])
        End Function
        Public Shared Function [etr]() As String
            Return NameOf([etr])
        End Function
        Public Shared Function [ets]() As String
            Return NameOf([ets])
        End Function
        Public Shared Function [ett]() As String
            Return NameOf([ett])
        End Function
        Public Shared Function [etu]() As String
            Return NameOf([etu])
        End Function
        Public Shared Function [etv]() As String
            Return NameOf([etv])
        End Function
        Public Shared Function [etw]() As String
            Return NameOf([etw])
        End Function
        Public Shared Function [etx]() As String
            Return NameOf([etx])
        End Function
        Public Shared Function [ety]() As String
            Return NameOf([ety])
        End Function
        Public Shared Function [etz]() As String
            Return NameOf([etz])
        End Function
        Public Shared Function [eua]() As String
            Return NameOf([eua])
        End Function
        Public Shared Function [eub]() As String
            Return NameOf([eub])
        End Function
        Public Shared Function [euc]() As String
            Return NameOf([euc])
        End Function
        Public Shared Function [eud]() As String
            Return NameOf([eud])
        End Function
        Public Shared Function [eue]() As String
            Return NameOf([eue])
        End Function
        Public Shared Function [euf]() As String
            Return NameOf([euf])
        End Function
        Public Shared Function [eug]() As String
            Return NameOf([eug])
        End Function
        Public Shared Function [euh]() As String
            Return NameOf([euh])
        End Function
        Public Shared Function [eui]() As String
            Return NameOf([eui])
        End Function
        Public Shared Function [euj]() As String
            Return NameOf([euj])
        End Function
        Public Shared Function [euk]() As String
            Return NameOf([euk])
        End Function
        Public Shared Function [eul]() As String
            Return NameOf([eul])
        End Function
        Public Shared Function [eum]() As String
            Return NameOf([eum])
        End Function
        Public Shared Function [eun]() As String
            Return NameOf([eun])
        End Function
        Public Shared Function [euo]() As String
            Return NameOf([euo])
        End Function
        Public Shared Function [eup]() As String
            Return NameOf([eup])
        End Function
        Public Shared Function [euq]() As String
            Return NameOf([euq])
        End Function
        Public Shared Function [eur]() As String
            Return NameOf([eur])
        End Function
        Public Shared Function [eus]() As String
            Return NameOf([eus])
        End Function
        Public Shared Function [eut]() As String
            Return NameOf([eut])
        End Function
        Public Shared Function [euu]() As String
            Return NameOf([euu])
        End Function
        Public Shared Function [euv]() As String
            Return NameOf([euv])
        End Function
        Public Shared Function [euw]() As String
            Return NameOf([euw])
        End Function
        Public Shared Function [eux]() As String
            Return NameOf([eux])
        End Function
        Public Shared Function [euy]() As String
            Return NameOf([euy])
        End Function
        Public Shared Function [euz]() As String
            Return NameOf([euz])
        End Function
        Public Shared Function [eva]() As String
            Return NameOf([eva])
        End Function
        Public Shared Function [evb]() As String
            Return NameOf([evb])
        End Function
        Public Shared Function [evc]() As String
            Return NameOf([evc])
        End Function
        Public Shared Function [evd]() As String
            Return NameOf([evd])
        End Function
        Public Shared Function [eve]() As String
            Return NameOf([eve])
        End Function
        Public Shared Function [evf]() As String
            Return NameOf([evf])
        End Function
        Public Shared Function [evg]() As String
            Return NameOf([evg])
        End Function
        Public Shared Function [evh]() As String
            Return NameOf([evh])
        End Function
        Public Shared Function [evi]() As String
            Return NameOf([evi])
        End Function
        Public Shared Function [evj]() As String
            Return NameOf([evj])
        End Function
        Public Shared Function [evk]() As String
            Return NameOf([evk])
        End Function
        Public Shared Function [evl]() As String
            Return NameOf([evl])
        End Function
        Public Shared Function [evm]() As String
            Return NameOf([evm])
        End Function
        Public Shared Function [evn]() As String
            Return NameOf([evn])
        End Function
        Public Shared Function [evo]() As String
            Return NameOf([evo])
        End Function
        Public Shared Function [evp]() As String
            Return NameOf([evp])
        End Function
        Public Shared Function [evq]() As String
            Return NameOf([evq])
        End Function
        Public Shared Function [evr]() As String
            Return NameOf([evr])
        End Function
        Public Shared Function [evs]() As String
            Return NameOf([evs])
        End Function
        Public Shared Function [evt]() As String
            Return NameOf([evt])
        End Function
        Public Shared Function [evu]() As String
            Return NameOf([evu])
        End Function
        Public Shared Function [evv]() As String
            Return NameOf([evv])
        End Function
        Public Shared Function [evw]() As String
            Return NameOf([evw])
        End Function
        Public Shared Function [evx]() As String
            Return NameOf([evx])
        End Function
        Public Shared Function [evy]() As String
            Return NameOf([evy])
        End Function
        Public Shared Function [evz]() As String
            Return NameOf([evz])
        End Function
        Public Shared Function [ewa]() As String
            Return NameOf([ewa])
        End Function
        Public Shared Function [ewb]() As String
            Return NameOf([ewb])
        End Function
        Public Shared Function [ewc]() As String
            Return NameOf([ewc])
        End Function
        Public Shared Function [ewd]() As String
            Return NameOf([ewd])
        End Function
        Public Shared Function [ewe]() As String
            Return NameOf([ewe])
        End Function
        Public Shared Function [ewf]() As String
            Return NameOf([ewf])
        End Function
        Public Shared Function [ewg]() As String
            Return NameOf([ewg])
        End Function
        Public Shared Function [ewh]() As String
            Return NameOf([ewh])
        End Function
        Public Shared Function [ewi]() As String
            Return NameOf([ewi])
        End Function
        Public Shared Function [ewj]() As String
            Return NameOf([ewj])
        End Function
        Public Shared Function [ewk]() As String
            Return NameOf([ewk])
        End Function
        Public Shared Function [ewl]() As String
            Return NameOf([ewl])
        End Function
        Public Shared Function [ewm]() As String
            Return NameOf([ewm])
        End Function
        Public Shared Function [ewn]() As String
            Return NameOf([ewn])
        End Function
        Public Shared Function [ewo]() As String
            Return NameOf([ewo])
        End Function
        Public Shared Function [ewp]() As String
            Return NameOf([ewp])
        End Function
        Public Shared Function [ewq]() As String
            Return NameOf([ewq])
        End Function
        Public Shared Function [ewr]() As String
            Return NameOf([ewr])
        End Function
        Public Shared Function [ews]() As String
            Return NameOf([ews])
        End Function
        Public Shared Function [ewt]() As String
            Return NameOf([ewt])
        End Function
        Public Shared Function [ewu]() As String
            Return NameOf([ewu])
        End Function
        Public Shared Function [ewv]() As String
            Return NameOf([ewv])
        End Function
        Public Shared Function [eww]() As String
            Return NameOf([eww])
        End Function
        Public Shared Function [ewx]() As String
            Return NameOf([ewx])
        End Function
        Public Shared Function [ewy]() As String
            Return NameOf([ewy])
        End Function
        Public Shared Function [hme]() As String
            Return NameOf([hme])
        End Function
        Public Shared Function [hmf]() As String
            Return NameOf([hmf])
        End Function
        Public Shared Function [ªª]() As String
            Return NameOf([ªª])
        End Function
        Public Shared Function [ªµ]() As String
            Return NameOf([ªµ])
        End Function
        Public Shared Function [ªº]() As String
            Return NameOf([ªº])
        End Function
        Public Shared Function [ªΈ]() As String
            Return NameOf([ªΈ])
        End Function
        Public Shared Function [ªΉ]() As String
            Return NameOf([ªΉ])
        End Function
        Public Shared Function [Δ]() As String
            Return NameOf([Δ])
        End Function
    End Class
End Namespace

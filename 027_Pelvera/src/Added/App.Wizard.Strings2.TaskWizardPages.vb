' The string table App.Wizard.Strings2 (hidden in the other version; no file holds it) as the task wizard's pages
' (App/Credentials FillInFieldPage = TaskPage, ImportSourcePage2 = SourcePage) call it: each member returns its own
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

    End Class
End Namespace

' App.Export.Forms.ReportStrings: the string table of the list exporter's report and wizard pages, which the
' first commit calls and does not hold. Each member is a placeholder that returns its own name.
Namespace App.Export.Forms
Friend NotInheritable Class ReportStrings

    Private Sub New()
    End Sub

    Friend Shared Function ACT_LOGV11() As String
        Return NameOf(ACT_LOGV11)
    End Function
    Friend Shared Function ActionsXmlFile() As String
        Return NameOf(ActionsXmlFile)
    End Function
    Friend Shared Function ActivityCountQuery() As String
        Return NameOf(ActivityCountQuery)
    End Function
    Friend Shared Function ActivityDatabaseFile() As String
        Return NameOf(ActivityDatabaseFile)
    End Function
    Friend Shared Function ActivityIndexFile() As String
        Return NameOf(ActivityIndexFile)
    End Function
    Friend Shared Function ActivityXmlFile() As String
        Return NameOf(ActivityXmlFile)
    End Function
    Friend Shared Function AllCountSuffix() As String
        Return NameOf(AllCountSuffix)
    End Function
    Friend Shared Function BatchFileNotFoundCaption() As String
        Return NameOf(BatchFileNotFoundCaption)
    End Function
    Friend Shared Function BatchFileNotFoundMessage() As String
        Return NameOf(BatchFileNotFoundMessage)
    End Function
    Friend Shared Function BatchFilePath() As String
        Return NameOf(BatchFilePath)
    End Function
    Friend Shared Function BatchFilePathAlt() As String
        Return NameOf(BatchFilePathAlt)
    End Function
    Friend Shared Function CFS_S() As String
        Return NameOf(CFS_S)
    End Function
    Friend Shared Function CLOSING_TAGS() As String
        Return NameOf(CLOSING_TAGS)
    End Function
    Friend Shared Function CLR_BLACK_STYLE() As String
        Return NameOf(CLR_BLACK_STYLE)
    End Function
    Friend Shared Function COLOR_BLUE_STYLE() As String
        Return NameOf(COLOR_BLUE_STYLE)
    End Function
    Friend Shared Function COLUMN_OPID() As String
        Return NameOf(COLUMN_OPID)
    End Function
    Friend Shared Function COLUMN_OPNAME() As String
        Return NameOf(COLUMN_OPNAME)
    End Function
    Friend Shared Function COMP_ACTIVITY() As String
        Return NameOf(COMP_ACTIVITY)
    End Function
    Friend Shared Function COMP_ACTIVITY_NO_LIMIT() As String
        Return NameOf(COMP_ACTIVITY_NO_LIMIT)
    End Function
    Friend Shared Function CON_TBL() As String
        Return NameOf(CON_TBL)
    End Function
    Friend Shared Function CatalogSheetKey() As String
        Return NameOf(CatalogSheetKey)
    End Function
    Friend Shared Function CatalogSheetName() As String
        Return NameOf(CatalogSheetName)
    End Function
    Friend Shared Function ColumnActivity() As String
        Return NameOf(ColumnActivity)
    End Function
    Friend Shared Function ColumnChangesFilter() As String
        Return NameOf(ColumnChangesFilter)
    End Function
    Friend Shared Function ColumnCount() As String
        Return NameOf(ColumnCount)
    End Function
    Friend Shared Function ColumnDestination() As String
        Return NameOf(ColumnDestination)
    End Function
    Friend Shared Function ColumnDetails() As String
        Return NameOf(ColumnDetails)
    End Function
    Friend Shared Function ColumnFilePath() As String
        Return NameOf(ColumnFilePath)
    End Function
    Friend Shared Function ColumnItemUrl() As String
        Return NameOf(ColumnItemUrl)
    End Function
    Friend Shared Function ColumnLevel() As String
        Return NameOf(ColumnLevel)
    End Function
    Friend Shared Function ColumnMappingLogLocation() As String
        Return NameOf(ColumnMappingLogLocation)
    End Function
    Friend Shared Function ColumnMappingLogSource() As String
        Return NameOf(ColumnMappingLogSource)
    End Function
    Friend Shared Function ColumnMessage() As String
        Return NameOf(ColumnMessage)
    End Function
    Friend Shared Function ColumnName() As String
        Return NameOf(ColumnName)
    End Function
    Friend Shared Function ColumnParentId() As String
        Return NameOf(ColumnParentId)
    End Function
    Friend Shared Function ColumnParentStatus() As String
        Return NameOf(ColumnParentStatus)
    End Function
    Friend Shared Function ColumnProcessed() As String
        Return NameOf(ColumnProcessed)
    End Function
    Friend Shared Function ColumnRemarks() As String
        Return NameOf(ColumnRemarks)
    End Function
    Friend Shared Function ColumnSeparator() As String
        Return NameOf(ColumnSeparator)
    End Function
    Friend Shared Function ColumnSequence() As String
        Return NameOf(ColumnSequence)
    End Function
    Friend Shared Function ColumnSize() As String
        Return NameOf(ColumnSize)
    End Function
    Friend Shared Function ColumnSource() As String
        Return NameOf(ColumnSource)
    End Function
    Friend Shared Function ColumnSourceUrl() As String
        Return NameOf(ColumnSourceUrl)
    End Function
    Friend Shared Function ColumnStatus() As String
        Return NameOf(ColumnStatus)
    End Function
    Friend Shared Function ColumnTime() As String
        Return NameOf(ColumnTime)
    End Function
    Friend Shared Function ColumnTitle() As String
        Return NameOf(ColumnTitle)
    End Function
    Friend Shared Function ColumnTotalProcessed() As String
        Return NameOf(ColumnTotalProcessed)
    End Function
    Friend Shared Function ColumnVersion() As String
        Return NameOf(ColumnVersion)
    End Function
    Friend Shared Function CommandFailedLogText() As String
        Return NameOf(CommandFailedLogText)
    End Function
    Friend Shared Function CompletedText() As String
        Return NameOf(CompletedText)
    End Function
    Friend Shared Function ConnectErrorText() As String
        Return NameOf(ConnectErrorText)
    End Function
    Friend Shared Function ConnectionPrefix() As String
        Return NameOf(ConnectionPrefix)
    End Function
    Friend Shared Function ConnectionStringEnd() As String
        Return NameOf(ConnectionStringEnd)
    End Function
    Friend Shared Function ConnectionStringStart() As String
        Return NameOf(ConnectionStringStart)
    End Function
    Friend Shared Function ConnectionSuffix() As String
        Return NameOf(ConnectionSuffix)
    End Function
    Friend Shared Function CopyTaskLogMessage() As String
        Return NameOf(CopyTaskLogMessage)
    End Function
    Friend Shared Function CopyTaskLogSource() As String
        Return NameOf(CopyTaskLogSource)
    End Function
    Friend Shared Function CountFormat() As String
        Return NameOf(CountFormat)
    End Function
    Friend Shared Function CreateInheritanceColumnCheckBoxName() As String
        Return NameOf(CreateInheritanceColumnCheckBoxName)
    End Function
    Friend Shared Function CreateInheritanceColumnText() As String
        Return NameOf(CreateInheritanceColumnText)
    End Function
    Friend Shared Function CreateListCountSuffix() As String
        Return NameOf(CreateListCountSuffix)
    End Function
    Friend Shared Function CreateMembershipandRoleCheckBoxName() As String
        Return NameOf(CreateMembershipandRoleCheckBoxName)
    End Function
    Friend Shared Function CreateMembershipandRoleText() As String
        Return NameOf(CreateMembershipandRoleText)
    End Function
    Friend Shared Function CreatedColumn() As String
        Return NameOf(CreatedColumn)
    End Function
    Friend Shared Function CurrentCountQuery() As String
        Return NameOf(CurrentCountQuery)
    End Function
    Friend Shared Function CurrentCountSuffix() As String
        Return NameOf(CurrentCountSuffix)
    End Function
    Friend Shared Function DBTS_TR() As String
        Return NameOf(DBTS_TR)
    End Function
    Friend Shared Function DOCTYPE() As String
        Return NameOf(DOCTYPE)
    End Function
    Friend Shared Function DOCUMENT_END() As String
        Return NameOf(DOCUMENT_END)
    End Function
    Friend Shared Function DatabaseFileName() As String
        Return NameOf(DatabaseFileName)
    End Function
    Friend Shared Function DateColumn() As String
        Return NameOf(DateColumn)
    End Function
    Friend Shared Function DefaultFontName() As String
        Return NameOf(DefaultFontName)
    End Function
    Friend Shared Function DefaultMappedColumn1() As String
        Return NameOf(DefaultMappedColumn1)
    End Function
    Friend Shared Function DefaultMappedColumn2() As String
        Return NameOf(DefaultMappedColumn2)
    End Function
    Friend Shared Function DefaultMappedColumn3() As String
        Return NameOf(DefaultMappedColumn3)
    End Function
    Friend Shared Function DefaultMappedColumn4() As String
        Return NameOf(DefaultMappedColumn4)
    End Function
    Friend Shared Function DefaultTaskType() As String
        Return NameOf(DefaultTaskType)
    End Function
    Friend Shared Function DeleteListCountSuffix() As String
        Return NameOf(DeleteListCountSuffix)
    End Function
    Friend Shared Function DetailSheetName() As String
        Return NameOf(DetailSheetName)
    End Function
    Friend Shared Function DetailsColumn() As String
        Return NameOf(DetailsColumn)
    End Function
    Friend Shared Function DetailsSheetKey() As String
        Return NameOf(DetailsSheetKey)
    End Function
    Friend Shared Function DocumentNameMask() As String
        Return NameOf(DocumentNameMask)
    End Function
    Friend Shared Function DocumentOperationFilter() As String
        Return NameOf(DocumentOperationFilter)
    End Function
    Friend Shared Function DonotExportPermissionRadioButtonName() As String
        Return NameOf(DonotExportPermissionRadioButtonName)
    End Function
    Friend Shared Function DonotExportPermissionText() As String
        Return NameOf(DonotExportPermissionText)
    End Function
    Friend Shared Function EPC_BR() As String
        Return NameOf(EPC_BR)
    End Function
    Friend Shared Function ERROR_ACTIVITY() As String
        Return NameOf(ERROR_ACTIVITY)
    End Function
    Friend Shared Function ERROR_ACTIVITY_DETAILS() As String
        Return NameOf(ERROR_ACTIVITY_DETAILS)
    End Function
    Friend Shared Function ERROR_S() As String
        Return NameOf(ERROR_S)
    End Function
    Friend Shared Function EXPORT_COMPLETE() As String
        Return NameOf(EXPORT_COMPLETE)
    End Function
    Friend Shared Function ErrorCaption() As String
        Return NameOf(ErrorCaption)
    End Function
    Friend Shared Function ErrorRootCaption() As String
        Return NameOf(ErrorRootCaption)
    End Function
    Friend Shared Function ErrorsCaption() As String
        Return NameOf(ErrorsCaption)
    End Function
    Friend Shared Function EventColumn() As String
        Return NameOf(EventColumn)
    End Function
    Friend Shared Function EventsTitle() As String
        Return NameOf(EventsTitle)
    End Function
    Friend Shared Function ExcelFileExtension() As String
        Return NameOf(ExcelFileExtension)
    End Function
    Friend Shared Function ExcelSheetName() As String
        Return NameOf(ExcelSheetName)
    End Function
    Friend Shared Function ExcelTaskType() As String
        Return NameOf(ExcelTaskType)
    End Function
    Friend Shared Function ExcludedFileExtension() As String
        Return NameOf(ExcludedFileExtension)
    End Function
    Friend Shared Function ExportErrorCaption() As String
        Return NameOf(ExportErrorCaption)
    End Function
    Friend Shared Function ExportItemPermissionCheckBoxName() As String
        Return NameOf(ExportItemPermissionCheckBoxName)
    End Function
    Friend Shared Function ExportItemPermissionText() As String
        Return NameOf(ExportItemPermissionText)
    End Function
    Friend Shared Function ExportListPermissionsCheckBoxName() As String
        Return NameOf(ExportListPermissionsCheckBoxName)
    End Function
    Friend Shared Function ExportLogMessage() As String
        Return NameOf(ExportLogMessage)
    End Function
    Friend Shared Function ExportLogMethod() As String
        Return NameOf(ExportLogMethod)
    End Function
    Friend Shared Function ExportLogSource() As String
        Return NameOf(ExportLogSource)
    End Function
    Friend Shared Function ExportPermissionOptionRadioButtonName() As String
        Return NameOf(ExportPermissionOptionRadioButtonName)
    End Function
    Friend Shared Function ExportPermissionText() As String
        Return NameOf(ExportPermissionText)
    End Function
    Friend Shared Function ExportProcessText() As String
        Return NameOf(ExportProcessText)
    End Function
    Friend Shared Function ExportProgressText() As String
        Return NameOf(ExportProgressText)
    End Function
    Friend Shared Function ExportRowsContext() As String
        Return NameOf(ExportRowsContext)
    End Function
    Friend Shared Function ExportSitePermissionsCheckBoxName() As String
        Return NameOf(ExportSitePermissionsCheckBoxName)
    End Function
    Friend Shared Function ExportXMLPictureBoxName() As String
        Return NameOf(ExportXMLPictureBoxName)
    End Function
    Friend Shared Function ExportXMLToolTipResourceKey() As String
        Return NameOf(ExportXMLToolTipResourceKey)
    End Function
    Friend Shared Function ExportingStatusText() As String
        Return NameOf(ExportingStatusText)
    End Function
    Friend Shared Function FILE_TYPE_MIN_STYLE() As String
        Return NameOf(FILE_TYPE_MIN_STYLE)
    End Function
    Friend Shared Function FILE_TYPE_STYLE() As String
        Return NameOf(FILE_TYPE_STYLE)
    End Function
    Friend Shared Function FNF_S() As String
        Return NameOf(FNF_S)
    End Function
    Friend Shared Function FONT_FS() As String
        Return NameOf(FONT_FS)
    End Function
    Friend Shared Function FieldValueColumn() As String
        Return NameOf(FieldValueColumn)
    End Function
    Friend Shared Function FileNameMaskRequiredCaption() As String
        Return NameOf(FileNameMaskRequiredCaption)
    End Function
    Friend Shared Function FileNameMaskRequiredMessage() As String
        Return NameOf(FileNameMaskRequiredMessage)
    End Function
    Friend Shared Function FilterSeparator() As String
        Return NameOf(FilterSeparator)
    End Function
    Friend Shared Function FolderItemType() As String
        Return NameOf(FolderItemType)
    End Function
    Friend Shared Function FontColorRgb() As String
        Return NameOf(FontColorRgb)
    End Function
    Friend Shared Function FromDate() As String
        Return NameOf(FromDate)
    End Function
    Friend Shared Function GeneralSecurityFilter() As String
        Return NameOf(GeneralSecurityFilter)
    End Function
    Friend Shared Function HEADER_OStatusTip() As String
        Return NameOf(HEADER_OStatusTip)
    End Function
    Friend Shared Function HEADER_STYLE() As String
        Return NameOf(HEADER_STYLE)
    End Function
    Friend Shared Function HEAD_START() As String
        Return NameOf(HEAD_START)
    End Function
    Friend Shared Function HTML_TYP() As String
        Return NameOf(HTML_TYP)
    End Function
    Friend Shared Function HeaderFillRgb() As String
        Return NameOf(HeaderFillRgb)
    End Function
    Friend Shared Function HtmlExportProgressText() As String
        Return NameOf(HtmlExportProgressText)
    End Function
    Friend Shared Function HtmlFileExtension() As String
        Return NameOf(HtmlFileExtension)
    End Function
    Friend Shared Function HtmlReportKey() As String
        Return NameOf(HtmlReportKey)
    End Function
    Friend Shared Function IconColumn() As String
        Return NameOf(IconColumn)
    End Function
    Friend Shared Function IdColumn() As String
        Return NameOf(IdColumn)
    End Function
    Friend Shared Function IgnoredCaption() As String
        Return NameOf(IgnoredCaption)
    End Function
    Friend Shared Function InheritanceStatusPictureBoxName() As String
        Return NameOf(InheritanceStatusPictureBoxName)
    End Function
    Friend Shared Function InheritanceStatusToolTipText() As String
        Return NameOf(InheritanceStatusToolTipText)
    End Function
    Friend Shared Function InitialText() As String
        Return NameOf(InitialText)
    End Function
    Friend Shared Function ItemColumn() As String
        Return NameOf(ItemColumn)
    End Function
    Friend Shared Function ItemLevelColumn() As String
        Return NameOf(ItemLevelColumn)
    End Function
    Friend Shared Function ItemsToExportPath() As String
        Return NameOf(ItemsToExportPath)
    End Function
    Friend Shared Function ItemsToExportPathAlt() As String
        Return NameOf(ItemsToExportPathAlt)
    End Function
    Friend Shared Function LINK_HOVER_STYLE() As String
        Return NameOf(LINK_HOVER_STYLE)
    End Function
    Friend Shared Function LINK_STYLE() As String
        Return NameOf(LINK_STYLE)
    End Function
    Friend Shared Function LINK_VISITED_STYLE() As String
        Return NameOf(LINK_VISITED_STYLE)
    End Function
    Friend Shared Function LOADING_DETAIL() As String
        Return NameOf(LOADING_DETAIL)
    End Function
    Friend Shared Function LOADING_DETAILS() As String
        Return NameOf(LOADING_DETAILS)
    End Function
    Friend Shared Function LOAD_COMPLETE() As String
        Return NameOf(LOAD_COMPLETE)
    End Function
    Friend Shared Function Label1Name() As String
        Return NameOf(Label1Name)
    End Function
    Friend Shared Function Label1Text() As String
        Return NameOf(Label1Text)
    End Function
    Friend Shared Function Label2Name() As String
        Return NameOf(Label2Name)
    End Function
    Friend Shared Function Label2Text() As String
        Return NameOf(Label2Text)
    End Function
    Friend Shared Function Label3Name() As String
        Return NameOf(Label3Name)
    End Function
    Friend Shared Function Label3Text() As String
        Return NameOf(Label3Text)
    End Function
    Friend Shared Function Label4Name() As String
        Return NameOf(Label4Name)
    End Function
    Friend Shared Function Label4Text() As String
        Return NameOf(Label4Text)
    End Function
    Friend Shared Function LevelColumn() As String
        Return NameOf(LevelColumn)
    End Function
    Friend Shared Function LinkEditor_lblItemCount() As String
        Return NameOf(LinkEditor_lblItemCount)
    End Function
    Friend Shared Function ListItemsSheetKey() As String
        Return NameOf(ListItemsSheetKey)
    End Function
    Friend Shared Function ListItemsWithViewsSheetKey() As String
        Return NameOf(ListItemsWithViewsSheetKey)
    End Function
    Friend Shared Function ListManagementFilter() As String
        Return NameOf(ListManagementFilter)
    End Function
    Friend Shared Function ListNameDateTimeMask() As String
        Return NameOf(ListNameDateTimeMask)
    End Function
    Friend Shared Function ListNameMask() As String
        Return NameOf(ListNameMask)
    End Function
    Friend Shared Function ListNameTimestampMask() As String
        Return NameOf(ListNameTimestampMask)
    End Function
    Friend Shared Function ListOperationFilter() As String
        Return NameOf(ListOperationFilter)
    End Function
    Friend Shared Function ListText() As String
        Return NameOf(ListText)
    End Function
    Friend Shared Function ListViewFontName() As String
        Return NameOf(ListViewFontName)
    End Function
    Friend Shared Function LoadChildRowsLogMethod() As String
        Return NameOf(LoadChildRowsLogMethod)
    End Function
    Friend Shared Function LoadChildRowsLogSource() As String
        Return NameOf(LoadChildRowsLogSource)
    End Function
    Friend Shared Function LoadErrorText() As String
        Return NameOf(LoadErrorText)
    End Function
    Friend Shared Function LoadLogLocation() As String
        Return NameOf(LoadLogLocation)
    End Function
    Friend Shared Function LoadLogSource() As String
        Return NameOf(LoadLogSource)
    End Function
    Friend Shared Function LoadLogTitle() As String
        Return NameOf(LoadLogTitle)
    End Function
    Friend Shared Function LocationColumn() As String
        Return NameOf(LocationColumn)
    End Function
    Friend Shared Function LocationPrefix() As String
        Return NameOf(LocationPrefix)
    End Function
    Friend Shared Function LogActivityLogSource() As String
        Return NameOf(LogActivityLogSource)
    End Function
    Friend Shared Function LogActivityQueryFailed() As String
        Return NameOf(LogActivityQueryFailed)
    End Function
    Friend Shared Function LogCategory() As String
        Return NameOf(LogCategory)
    End Function
    Friend Shared Function LogCountsFailed() As String
        Return NameOf(LogCountsFailed)
    End Function
    Friend Shared Function LogEntryFilter() As String
        Return NameOf(LogEntryFilter)
    End Function
    Friend Shared Function LogMethodName() As String
        Return NameOf(LogMethodName)
    End Function
    Friend Shared Function LogOptions_ActivityLogFile() As String
        Return NameOf(LogOptions_ActivityLogFile)
    End Function
    Friend Shared Function LogOptions_AndListItem() As String
        Return NameOf(LogOptions_AndListItem)
    End Function
    Friend Shared Function LogOptions_Colon() As String
        Return NameOf(LogOptions_Colon)
    End Function
    Friend Shared Function LogOptions_ConditionListContents() As String
        Return NameOf(LogOptions_ConditionListContents)
    End Function
    Friend Shared Function LogOptions_DataSearchFilter() As String
        Return NameOf(LogOptions_DataSearchFilter)
    End Function
    Friend Shared Function LogOptions_Error_message01() As String
        Return NameOf(LogOptions_Error_message01)
    End Function
    Friend Shared Function LogOptions_Error_message02() As String
        Return NameOf(LogOptions_Error_message02)
    End Function
    Friend Shared Function LogOptions_IncludeItemAttachments() As String
        Return NameOf(LogOptions_IncludeItemAttachments)
    End Function
    Friend Shared Function LogOptions_IncludeItemProperties() As String
        Return NameOf(LogOptions_IncludeItemProperties)
    End Function
    Friend Shared Function LogOptions_IncludeItemVersions() As String
        Return NameOf(LogOptions_IncludeItemVersions)
    End Function
    Friend Shared Function LogOptions_LDetails() As String
        Return NameOf(LogOptions_LDetails)
    End Function
    Friend Shared Function LogOptions_ObjColumnBookmark() As String
        Return NameOf(LogOptions_ObjColumnBookmark)
    End Function
    Friend Shared Function LogOptions_ObjColumnFileParent() As String
        Return NameOf(LogOptions_ObjColumnFileParent)
    End Function
    Friend Shared Function LogOptions_ObjColumnItemsUpSize() As String
        Return NameOf(LogOptions_ObjColumnItemsUpSize)
    End Function
    Friend Shared Function LogOptions_ObjColumnParntcnt() As String
        Return NameOf(LogOptions_ObjColumnParntcnt)
    End Function
    Friend Shared Function LogOptions_ObjColumnSite() As String
        Return NameOf(LogOptions_ObjColumnSite)
    End Function
    Friend Shared Function LogOptions_ObjColumnTotalitemcount() As String
        Return NameOf(LogOptions_ObjColumnTotalitemcount)
    End Function
    Friend Shared Function LogOptions_ObjColumnlist() As String
        Return NameOf(LogOptions_ObjColumnlist)
    End Function
    Friend Shared Function LogOptions_SelectTotalCount() As String
        Return NameOf(LogOptions_SelectTotalCount)
    End Function
    Friend Shared Function LogOptions_SelectTotalItems() As String
        Return NameOf(LogOptions_SelectTotalItems)
    End Function
    Friend Shared Function LogOptions_SelectTotalLists() As String
        Return NameOf(LogOptions_SelectTotalLists)
    End Function
    Friend Shared Function LogOptions_SelectTotalSites() As String
        Return NameOf(LogOptions_SelectTotalSites)
    End Function
    Friend Shared Function LogOptions_SelectWebsCount() As String
        Return NameOf(LogOptions_SelectWebsCount)
    End Function
    Friend Shared Function LogOptions_SingleQuote() As String
        Return NameOf(LogOptions_SingleQuote)
    End Function
    Friend Shared Function LogOptions_SingleQuoteCloseBracket() As String
        Return NameOf(LogOptions_SingleQuoteCloseBracket)
    End Function
    Friend Shared Function LogOptions_SiteUrl() As String
        Return NameOf(LogOptions_SiteUrl)
    End Function
    Friend Shared Function LogOptions_Union() As String
        Return NameOf(LogOptions_Union)
    End Function
    Friend Shared Function LogOptions_activitylogs() As String
        Return NameOf(LogOptions_activitylogs)
    End Function
    Friend Shared Function LogOptions_constantText1() As String
        Return NameOf(LogOptions_constantText1)
    End Function
    Friend Shared Function LogOptions_inputselQuery() As String
        Return NameOf(LogOptions_inputselQuery)
    End Function
    Friend Shared Function LogOptions_loggingAnActivity_constantText1() As String
        Return NameOf(LogOptions_loggingAnActivity_constantText1)
    End Function
    Friend Shared Function LogOptions_msgex001() As String
        Return NameOf(LogOptions_msgex001)
    End Function
    Friend Shared Function LogOptions_msgex002() As String
        Return NameOf(LogOptions_msgex002)
    End Function
    Friend Shared Function LogOptions_outselQuery() As String
        Return NameOf(LogOptions_outselQuery)
    End Function
    Friend Shared Function LogOptions_queryPref() As String
        Return NameOf(LogOptions_queryPref)
    End Function
    Friend Shared Function LogPopulateFailed() As String
        Return NameOf(LogPopulateFailed)
    End Function
    Friend Shared Function LogSource() As String
        Return NameOf(LogSource)
    End Function
    Friend Shared Function LogSourceName() As String
        Return NameOf(LogSourceName)
    End Function
    Friend Shared Function MacroBuilderDialogText() As String
        Return NameOf(MacroBuilderDialogText)
    End Function
    Friend Shared Function MacroBuilderHeading() As String
        Return NameOf(MacroBuilderHeading)
    End Function
    Friend Shared Function MacroBuilderLogLocation() As String
        Return NameOf(MacroBuilderLogLocation)
    End Function
    Friend Shared Function MacroBuilderLogSource() As String
        Return NameOf(MacroBuilderLogSource)
    End Function
    Friend Shared Function MacroFieldLabel() As String
        Return NameOf(MacroFieldLabel)
    End Function
    Friend Shared Function MacroKey1() As String
        Return NameOf(MacroKey1)
    End Function
    Friend Shared Function MacroKey2() As String
        Return NameOf(MacroKey2)
    End Function
    Friend Shared Function MacroKey3() As String
        Return NameOf(MacroKey3)
    End Function
    Friend Shared Function MacroKey4() As String
        Return NameOf(MacroKey4)
    End Function
    Friend Shared Function MacroKey5() As String
        Return NameOf(MacroKey5)
    End Function
    Friend Shared Function MacroKey6() As String
        Return NameOf(MacroKey6)
    End Function
    Friend Shared Function MacroSample1() As String
        Return NameOf(MacroSample1)
    End Function
    Friend Shared Function MacroSample2() As String
        Return NameOf(MacroSample2)
    End Function
    Friend Shared Function MacroSample3() As String
        Return NameOf(MacroSample3)
    End Function
    Friend Shared Function MacroSample5() As String
        Return NameOf(MacroSample5)
    End Function
    Friend Shared Function MacroSample6() As String
        Return NameOf(MacroSample6)
    End Function
    Friend Shared Function MessageCaption() As String
        Return NameOf(MessageCaption)
    End Function
    Friend Shared Function MetadataMask() As String
        Return NameOf(MetadataMask)
    End Function
    Friend Shared Function MetadataOptionsLogSource() As String
        Return NameOf(MetadataOptionsLogSource)
    End Function
    Friend Shared Function MetadataPath() As String
        Return NameOf(MetadataPath)
    End Function
    Friend Shared Function MetadataPathAlt() As String
        Return NameOf(MetadataPathAlt)
    End Function
    Friend Shared Function ModifiedByColumn() As String
        Return NameOf(ModifiedByColumn)
    End Function
    Friend Shared Function ModifiedColumn() As String
        Return NameOf(ModifiedColumn)
    End Function
    Friend Shared Function NODE_PROPERTY_ARG() As String
        Return NameOf(NODE_PROPERTY_ARG)
    End Function
    Friend Shared Function NODE_PROPERTY_NAME() As String
        Return NameOf(NODE_PROPERTY_NAME)
    End Function
    Friend Shared Function NOHOVER_STYLE() As String
        Return NameOf(NOHOVER_STYLE)
    End Function
    Friend Shared Function NameColumn() As String
        Return NameOf(NameColumn)
    End Function
    Friend Shared Function NavigatingLogMethod() As String
        Return NameOf(NavigatingLogMethod)
    End Function
    Friend Shared Function NavigatingLogSource() As String
        Return NameOf(NavigatingLogSource)
    End Function
    Friend Shared Function NextSizeColumn() As String
        Return NameOf(NextSizeColumn)
    End Function
    Friend Shared Function NoColumnsMessage() As String
        Return NameOf(NoColumnsMessage)
    End Function
    Friend Shared Function NoRecordsFound() As String
        Return NameOf(NoRecordsFound)
    End Function
    Friend Shared Function NoRecordsText() As String
        Return NameOf(NoRecordsText)
    End Function
    Friend Shared Function NoViewsMessage() As String
        Return NameOf(NoViewsMessage)
    End Function
    Friend Shared Function OS_CF_ACTIVITYLINK() As String
        Return NameOf(OS_CF_ACTIVITYLINK)
    End Function
    Friend Shared Function OUTERERROR_ACTIVITYDETAILS() As String
        Return NameOf(OUTERERROR_ACTIVITYDETAILS)
    End Function
    Friend Shared Function OriginalFileKey() As String
        Return NameOf(OriginalFileKey)
    End Function
    Friend Shared Function OriginalFileSuffix() As String
        Return NameOf(OriginalFileSuffix)
    End Function
    Friend Shared Function OtherCountQuery() As String
        Return NameOf(OtherCountQuery)
    End Function
    Friend Shared Function OtherCountSuffix() As String
        Return NameOf(OtherCountSuffix)
    End Function
    Friend Shared Function PATH_S() As String
        Return NameOf(PATH_S)
    End Function
    Friend Shared Function PNFEM() As String
        Return NameOf(PNFEM)
    End Function
    Friend Shared Function PROVIDER_ACCESS() As String
        Return NameOf(PROVIDER_ACCESS)
    End Function
    Friend Shared Function PWD_CFS() As String
        Return NameOf(PWD_CFS)
    End Function
    Friend Shared Function PageCompletedText() As String
        Return NameOf(PageCompletedText)
    End Function
    Friend Shared Function PageDescription() As String
        Return NameOf(PageDescription)
    End Function
    Friend Shared Function PagedSheetName() As String
        Return NameOf(PagedSheetName)
    End Function
    Friend Shared Function PathSeparator() As String
        Return NameOf(PathSeparator)
    End Function
    Friend Shared Function PermissionLabelName() As String
        Return NameOf(PermissionLabelName)
    End Function
    Friend Shared Function PermissionLabelText() As String
        Return NameOf(PermissionLabelText)
    End Function
    Friend Shared Function PermissionLevelColumn() As String
        Return NameOf(PermissionLevelColumn)
    End Function
    Friend Shared Function PermissionOptionsPageName() As String
        Return NameOf(PermissionOptionsPageName)
    End Function
    Friend Shared Function PermissionPageDescription() As String
        Return NameOf(PermissionPageDescription)
    End Function
    Friend Shared Function PermissionPageDesignerText() As String
        Return NameOf(PermissionPageDesignerText)
    End Function
    Friend Shared Function PermissionPageText() As String
        Return NameOf(PermissionPageText)
    End Function
    Friend Shared Function PermissionToolTipTitle() As String
        Return NameOf(PermissionToolTipTitle)
    End Function
    Friend Shared Function PermissionsOptionPanelName() As String
        Return NameOf(PermissionsOptionPanelName)
    End Function
    Friend Shared Function PlaceholderRowText() As String
        Return NameOf(PlaceholderRowText)
    End Function
    Friend Shared Function PreviousCountQuery() As String
        Return NameOf(PreviousCountQuery)
    End Function
    Friend Shared Function PreviousCountSuffix() As String
        Return NameOf(PreviousCountSuffix)
    End Function
    Friend Shared Function ProgressDone() As String
        Return NameOf(ProgressDone)
    End Function
    Friend Shared Function ProgressErrorsLoaded() As String
        Return NameOf(ProgressErrorsLoaded)
    End Function
    Friend Shared Function ReadCountsContext() As String
        Return NameOf(ReadCountsContext)
    End Function
    Friend Shared Function ReportBodySheetKey() As String
        Return NameOf(ReportBodySheetKey)
    End Function
    Friend Shared Function ReportRowsSheetKey() As String
        Return NameOf(ReportRowsSheetKey)
    End Function
    Friend Shared Function RoleUserFormatText() As String
        Return NameOf(RoleUserFormatText)
    End Function
    Friend Shared Function RoleUserPictureBoxName() As String
        Return NameOf(RoleUserPictureBoxName)
    End Function
    Friend Shared Function RoleUserRadioButtonName() As String
        Return NameOf(RoleUserRadioButtonName)
    End Function
    Friend Shared Function RoleUserToolTipText() As String
        Return NameOf(RoleUserToolTipText)
    End Function
    Friend Shared Function SAMPLEV_ACTUAL() As String
        Return NameOf(SAMPLEV_ACTUAL)
    End Function
    Friend Shared Function SECTION_BREAK() As String
        Return NameOf(SECTION_BREAK)
    End Function
    Friend Shared Function SELECT_COUNT_MAPPEDUSERS() As String
        Return NameOf(SELECT_COUNT_MAPPEDUSERS)
    End Function
    Friend Shared Function SELECT_COUNT_MAPPING() As String
        Return NameOf(SELECT_COUNT_MAPPING)
    End Function
    Friend Shared Function SELECT_LOG_MAPPING_DETAILS_CONTENTCONSISTENCY() As String
        Return NameOf(SELECT_LOG_MAPPING_DETAILS_CONTENTCONSISTENCY)
    End Function
    Friend Shared Function SEPARATOR_LINE() As String
        Return NameOf(SEPARATOR_LINE)
    End Function
    Friend Shared Function SERVERTASK_S() As String
        Return NameOf(SERVERTASK_S)
    End Function
    Friend Shared Function SET_VALUE() As String
        Return NameOf(SET_VALUE)
    End Function
    Friend Shared Function SOURCE_TEXT() As String
        Return NameOf(SOURCE_TEXT)
    End Function
    Friend Shared Function SPLITTING_FILE() As String
        Return NameOf(SPLITTING_FILE)
    End Function
    Friend Shared Function SPLIT_COMPLETE() As String
        Return NameOf(SPLIT_COMPLETE)
    End Function
    Friend Shared Function START_TS() As String
        Return NameOf(START_TS)
    End Function
    Friend Shared Function STXTHEADER_STYLE() As String
        Return NameOf(STXTHEADER_STYLE)
    End Function
    Friend Shared Function STYLE_BLOCK_END() As String
        Return NameOf(STYLE_BLOCK_END)
    End Function
    Friend Shared Function STYLE_START() As String
        Return NameOf(STYLE_START)
    End Function
    Friend Shared Function SUMMARY_DETAILS() As String
        Return NameOf(SUMMARY_DETAILS)
    End Function
    Friend Shared Function SaveErrorText() As String
        Return NameOf(SaveErrorText)
    End Function
    Friend Shared Function SaveLogLocation() As String
        Return NameOf(SaveLogLocation)
    End Function
    Friend Shared Function SaveLogSource() As String
        Return NameOf(SaveLogSource)
    End Function
    Friend Shared Function SaveLogTitle() As String
        Return NameOf(SaveLogTitle)
    End Function
    Friend Shared Function SchemaCompare_lblListCount2() As String
        Return NameOf(SchemaCompare_lblListCount2)
    End Function
    Friend Shared Function SchemaCompare_lblSiteCount() As String
        Return NameOf(SchemaCompare_lblSiteCount)
    End Function
    Friend Shared Function Search_lblWebApp() As String
        Return NameOf(Search_lblWebApp)
    End Function
    Friend Shared Function SelectAllCount() As String
        Return NameOf(SelectAllCount)
    End Function
    Friend Shared Function SelectCreateListCount() As String
        Return NameOf(SelectCreateListCount)
    End Function
    Friend Shared Function SelectDeleteListCount() As String
        Return NameOf(SelectDeleteListCount)
    End Function
    Friend Shared Function SelectEventCount() As String
        Return NameOf(SelectEventCount)
    End Function
    Friend Shared Function SelectEventsAfter() As String
        Return NameOf(SelectEventsAfter)
    End Function
    Friend Shared Function SelectEventsBase() As String
        Return NameOf(SelectEventsBase)
    End Function
    Friend Shared Function SelectPermissionLevelError() As String
        Return NameOf(SelectPermissionLevelError)
    End Function
    Friend Shared Function SelectQuery() As String
        Return NameOf(SelectQuery)
    End Function
    Friend Shared Function SelectTotalCount() As String
        Return NameOf(SelectTotalCount)
    End Function
    Friend Shared Function SequenceColumn() As String
        Return NameOf(SequenceColumn)
    End Function
    Friend Shared Function SequenceDatabaseFile() As String
        Return NameOf(SequenceDatabaseFile)
    End Function
    Friend Shared Function SessionPath() As String
        Return NameOf(SessionPath)
    End Function
    Friend Shared Function SessionPathAlt() As String
        Return NameOf(SessionPathAlt)
    End Function
    Friend Shared Function SettingsFileName() As String
        Return NameOf(SettingsFileName)
    End Function
    Friend Shared Function ShowWizardLogMessage() As String
        Return NameOf(ShowWizardLogMessage)
    End Function
    Friend Shared Function ShowWizardLogSource() As String
        Return NameOf(ShowWizardLogSource)
    End Function
    Friend Shared Function SiteCollectionFilter() As String
        Return NameOf(SiteCollectionFilter)
    End Function
    Friend Shared Function SiteMarker() As String
        Return NameOf(SiteMarker)
    End Function
    Friend Shared Function SiteNameMask() As String
        Return NameOf(SiteNameMask)
    End Function
    Friend Shared Function SiteOperationFilter() As String
        Return NameOf(SiteOperationFilter)
    End Function
    Friend Shared Function SiteText() As String
        Return NameOf(SiteText)
    End Function
    Friend Shared Function SizeColumn() As String
        Return NameOf(SizeColumn)
    End Function
    Friend Shared Function SqlActionFilter() As String
        Return NameOf(SqlActionFilter)
    End Function
    Friend Shared Function SqlActionGroupFilter() As String
        Return NameOf(SqlActionGroupFilter)
    End Function
    Friend Shared Function SqlActivityFilter() As String
        Return NameOf(SqlActivityFilter)
    End Function
    Friend Shared Function SqlCountActivities() As String
        Return NameOf(SqlCountActivities)
    End Function
    Friend Shared Function SqlCountErrors() As String
        Return NameOf(SqlCountErrors)
    End Function
    Friend Shared Function SqlCountIgnored() As String
        Return NameOf(SqlCountIgnored)
    End Function
    Friend Shared Function SqlCountSuccess() As String
        Return NameOf(SqlCountSuccess)
    End Function
    Friend Shared Function SqlCountWarnings() As String
        Return NameOf(SqlCountWarnings)
    End Function
    Friend Shared Function SqlFilterJoin() As String
        Return NameOf(SqlFilterJoin)
    End Function
    Friend Shared Function SqlSelectActivities() As String
        Return NameOf(SqlSelectActivities)
    End Function
    Friend Shared Function SqlSelectSequences() As String
        Return NameOf(SqlSelectSequences)
    End Function
    Friend Shared Function SqlStatusFilter() As String
        Return NameOf(SqlStatusFilter)
    End Function
    Friend Shared Function SqlTaskType() As String
        Return NameOf(SqlTaskType)
    End Function
    Friend Shared Function SqlWhere() As String
        Return NameOf(SqlWhere)
    End Function
    Friend Shared Function StartTimeFormat() As String
        Return NameOf(StartTimeFormat)
    End Function
    Friend Shared Function StatusColumn() As String
        Return NameOf(StatusColumn)
    End Function
    Friend Shared Function SuccessCaption() As String
        Return NameOf(SuccessCaption)
    End Function
    Friend Shared Function SummaryCompletedText() As String
        Return NameOf(SummaryCompletedText)
    End Function
    Friend Shared Function SummaryProcessText() As String
        Return NameOf(SummaryProcessText)
    End Function
    Friend Shared Function SummarySheetKey() As String
        Return NameOf(SummarySheetKey)
    End Function
    Friend Shared Function SummarySheetName() As String
        Return NameOf(SummarySheetName)
    End Function
    Friend Shared Function TABLEIMGS_STYLE() As String
        Return NameOf(TABLEIMGS_STYLE)
    End Function
    Friend Shared Function TABLE_CELL_STYLE() As String
        Return NameOf(TABLE_CELL_STYLE)
    End Function
    Friend Shared Function TABLE_HEAD_STYLE() As String
        Return NameOf(TABLE_HEAD_STYLE)
    End Function
    Friend Shared Function TABLE_ROWITEM() As String
        Return NameOf(TABLE_ROWITEM)
    End Function
    Friend Shared Function TABLE_STYLE() As String
        Return NameOf(TABLE_STYLE)
    End Function
    Friend Shared Function TABLE_TR_STYLE() As String
        Return NameOf(TABLE_TR_STYLE)
    End Function
    Friend Shared Function TARGET_TEXT() As String
        Return NameOf(TARGET_TEXT)
    End Function
    Friend Shared Function TD_TR_STYLE() As String
        Return NameOf(TD_TR_STYLE)
    End Function
    Friend Shared Function TITLE_CLS() As String
        Return NameOf(TITLE_CLS)
    End Function
    Friend Shared Function TR_BR() As String
        Return NameOf(TR_BR)
    End Function
    Friend Shared Function TaskSettingsFileName() As String
        Return NameOf(TaskSettingsFileName)
    End Function
    Friend Shared Function TemplateFieldLabel() As String
        Return NameOf(TemplateFieldLabel)
    End Function
    Friend Shared Function TemplateLogMethod() As String
        Return NameOf(TemplateLogMethod)
    End Function
    Friend Shared Function TemplateLogSource() As String
        Return NameOf(TemplateLogSource)
    End Function
    Friend Shared Function TemplateResourceName() As String
        Return NameOf(TemplateResourceName)
    End Function
    Friend Shared Function TitleColumn() As String
        Return NameOf(TitleColumn)
    End Function
    Friend Shared Function TotalCountQuery() As String
        Return NameOf(TotalCountQuery)
    End Function
    Friend Shared Function TotalCountSuffix() As String
        Return NameOf(TotalCountSuffix)
    End Function
    Friend Shared Function TypeColumn() As String
        Return NameOf(TypeColumn)
    End Function
    Friend Shared Function UI_Message__FailedToLoad() As String
        Return NameOf(UI_Message__FailedToLoad)
    End Function
    Friend Shared Function UI_title_LoadingError() As String
        Return NameOf(UI_title_LoadingError)
    End Function
    Friend Shared Function UrlColumn() As String
        Return NameOf(UrlColumn)
    End Function
    Friend Shared Function UrlMarker() As String
        Return NameOf(UrlMarker)
    End Function
    Friend Shared Function UsedSizeColumn() As String
        Return NameOf(UsedSizeColumn)
    End Function
    Friend Shared Function UserColumn() As String
        Return NameOf(UserColumn)
    End Function
    Friend Shared Function UserIdColumn() As String
        Return NameOf(UserIdColumn)
    End Function
    Friend Shared Function UserRoleFormatText() As String
        Return NameOf(UserRoleFormatText)
    End Function
    Friend Shared Function UserRolePictureBoxName() As String
        Return NameOf(UserRolePictureBoxName)
    End Function
    Friend Shared Function UserRoleRadioButtonName() As String
        Return NameOf(UserRoleRadioButtonName)
    End Function
    Friend Shared Function UserRoleToolTipText() As String
        Return NameOf(UserRoleToolTipText)
    End Function
    Friend Shared Function VALUE_ACTUAL() As String
        Return NameOf(VALUE_ACTUAL)
    End Function
    Friend Shared Function VersionColumn() As String
        Return NameOf(VersionColumn)
    End Function
    Friend Shared Function ViewOwnerMemberName() As String
        Return NameOf(ViewOwnerMemberName)
    End Function
    Friend Shared Function WRITING_EXCEL() As String
        Return NameOf(WRITING_EXCEL)
    End Function
    Friend Shared Function WarningsCaption() As String
        Return NameOf(WarningsCaption)
    End Function
    Friend Shared Function cmp() As String
        Return NameOf(cmp)
    End Function
    Friend Shared Function cmt() As String
        Return NameOf(cmt)
    End Function
    Friend Shared Function coc() As String
        Return NameOf(coc)
    End Function
    Friend Shared Function cpo() As String
        Return NameOf(cpo)
    End Function
    Friend Shared Function cpq() As String
        Return NameOf(cpq)
    End Function
    Friend Shared Function crf() As String
        Return NameOf(crf)
    End Function
    Friend Shared Function crg() As String
        Return NameOf(crg)
    End Function
    Friend Shared Function crh() As String
        Return NameOf(crh)
    End Function
    Friend Shared Function crk() As String
        Return NameOf(crk)
    End Function
    Friend Shared Function crl() As String
        Return NameOf(crl)
    End Function
    Friend Shared Function crm() As String
        Return NameOf(crm)
    End Function
    Friend Shared Function crn() As String
        Return NameOf(crn)
    End Function
    Friend Shared Function cro() As String
        Return NameOf(cro)
    End Function
    Friend Shared Function crr() As String
        Return NameOf(crr)
    End Function
    Friend Shared Function crt() As String
        Return NameOf(crt)
    End Function
    Friend Shared Function cru() As String
        Return NameOf(cru)
    End Function
    Friend Shared Function crv() As String
        Return NameOf(crv)
    End Function
    Friend Shared Function crx() As String
        Return NameOf(crx)
    End Function
    Friend Shared Function crz() As String
        Return NameOf(crz)
    End Function
    Friend Shared Function csa() As String
        Return NameOf(csa)
    End Function
    Friend Shared Function csb() As String
        Return NameOf(csb)
    End Function
    Friend Shared Function csc() As String
        Return NameOf(csc)
    End Function
    Friend Shared Function csf() As String
        Return NameOf(csf)
    End Function
    Friend Shared Function csg() As String
        Return NameOf(csg)
    End Function
    Friend Shared Function csh() As String
        Return NameOf(csh)
    End Function
    Friend Shared Function csi() As String
        Return NameOf(csi)
    End Function
    Friend Shared Function csj() As String
        Return NameOf(csj)
    End Function
    Friend Shared Function cul() As String
        Return NameOf(cul)
    End Function
    Friend Shared Function cum() As String
        Return NameOf(cum)
    End Function
    Friend Shared Function cun() As String
        Return NameOf(cun)
    End Function
    Friend Shared Function cup() As String
        Return NameOf(cup)
    End Function
    Friend Shared Function cur() As String
        Return NameOf(cur)
    End Function
    Friend Shared Function cvm() As String
        Return NameOf(cvm)
    End Function
    Friend Shared Function cvo() As String
        Return NameOf(cvo)
    End Function
    Friend Shared Function cvq() As String
        Return NameOf(cvq)
    End Function
    Friend Shared Function cvt() As String
        Return NameOf(cvt)
    End Function
    Friend Shared Function cvu() As String
        Return NameOf(cvu)
    End Function
    Friend Shared Function cvv() As String
        Return NameOf(cvv)
    End Function
    Friend Shared Function cvw() As String
        Return NameOf(cvw)
    End Function
    Friend Shared Function cvx() As String
        Return NameOf(cvx)
    End Function
    Friend Shared Function cvy() As String
        Return NameOf(cvy)
    End Function
    Friend Shared Function cvz() As String
        Return NameOf(cvz)
    End Function
    Friend Shared Function cwa() As String
        Return NameOf(cwa)
    End Function
    Friend Shared Function cwb() As String
        Return NameOf(cwb)
    End Function
    Friend Shared Function cwd() As String
        Return NameOf(cwd)
    End Function
    Friend Shared Function cwe() As String
        Return NameOf(cwe)
    End Function
    Friend Shared Function cwf() As String
        Return NameOf(cwf)
    End Function
    Friend Shared Function cwg() As String
        Return NameOf(cwg)
    End Function
    Friend Shared Function cwh() As String
        Return NameOf(cwh)
    End Function
    Friend Shared Function cwi() As String
        Return NameOf(cwi)
    End Function
    Friend Shared Function cwj() As String
        Return NameOf(cwj)
    End Function
    Friend Shared Function cwk() As String
        Return NameOf(cwk)
    End Function
    Friend Shared Function cwl() As String
        Return NameOf(cwl)
    End Function
    Friend Shared Function cwm() As String
        Return NameOf(cwm)
    End Function
    Friend Shared Function cwn() As String
        Return NameOf(cwn)
    End Function
    Friend Shared Function cwo() As String
        Return NameOf(cwo)
    End Function
    Friend Shared Function cwp() As String
        Return NameOf(cwp)
    End Function
    Friend Shared Function cwq() As String
        Return NameOf(cwq)
    End Function
    Friend Shared Function cwr() As String
        Return NameOf(cwr)
    End Function
    Friend Shared Function cws() As String
        Return NameOf(cws)
    End Function
    Friend Shared Function cwt() As String
        Return NameOf(cwt)
    End Function
    Friend Shared Function cwu() As String
        Return NameOf(cwu)
    End Function
    Friend Shared Function cwv() As String
        Return NameOf(cwv)
    End Function
    Friend Shared Function cww() As String
        Return NameOf(cww)
    End Function
    Friend Shared Function cwx() As String
        Return NameOf(cwx)
    End Function
    Friend Shared Function cwy() As String
        Return NameOf(cwy)
    End Function
    Friend Shared Function cwz() As String
        Return NameOf(cwz)
    End Function
    Friend Shared Function cxa() As String
        Return NameOf(cxa)
    End Function
    Friend Shared Function cxb() As String
        Return NameOf(cxb)
    End Function
    Friend Shared Function cxc() As String
        Return NameOf(cxc)
    End Function
    Friend Shared Function cxd() As String
        Return NameOf(cxd)
    End Function
    Friend Shared Function cxp() As String
        Return NameOf(cxp)
    End Function
    Friend Shared Function cxq() As String
        Return NameOf(cxq)
    End Function
    Friend Shared Function cxw() As String
        Return NameOf(cxw)
    End Function
    Friend Shared Function cxx() As String
        Return NameOf(cxx)
    End Function
    Friend Shared Function cyc() As String
        Return NameOf(cyc)
    End Function
    Friend Shared Function cyd() As String
        Return NameOf(cyd)
    End Function
    Friend Shared Function cye() As String
        Return NameOf(cye)
    End Function
    Friend Shared Function cyf() As String
        Return NameOf(cyf)
    End Function
    Friend Shared Function cyg() As String
        Return NameOf(cyg)
    End Function
    Friend Shared Function cyh() As String
        Return NameOf(cyh)
    End Function
    Friend Shared Function cyi() As String
        Return NameOf(cyi)
    End Function
    Friend Shared Function cyj() As String
        Return NameOf(cyj)
    End Function
    Friend Shared Function cyk() As String
        Return NameOf(cyk)
    End Function
    Friend Shared Function cyl() As String
        Return NameOf(cyl)
    End Function
    Friend Shared Function cyo() As String
        Return NameOf(cyo)
    End Function
    Friend Shared Function cyp() As String
        Return NameOf(cyp)
    End Function
    Friend Shared Function cyq() As String
        Return NameOf(cyq)
    End Function
    Friend Shared Function cyy() As String
        Return NameOf(cyy)
    End Function
    Friend Shared Function cza() As String
        Return NameOf(cza)
    End Function
    Friend Shared Function czb() As String
        Return NameOf(czb)
    End Function
    Friend Shared Function czc() As String
        Return NameOf(czc)
    End Function
    Friend Shared Function czd() As String
        Return NameOf(czd)
    End Function
    Friend Shared Function cze() As String
        Return NameOf(cze)
    End Function
    Friend Shared Function czf() As String
        Return NameOf(czf)
    End Function
    Friend Shared Function czg() As String
        Return NameOf(czg)
    End Function
    Friend Shared Function czh() As String
        Return NameOf(czh)
    End Function
    Friend Shared Function czi() As String
        Return NameOf(czi)
    End Function
    Friend Shared Function czj() As String
        Return NameOf(czj)
    End Function
    Friend Shared Function czk() As String
        Return NameOf(czk)
    End Function
    Friend Shared Function czl() As String
        Return NameOf(czl)
    End Function
    Friend Shared Function czm() As String
        Return NameOf(czm)
    End Function
    Friend Shared Function czn() As String
        Return NameOf(czn)
    End Function
    Friend Shared Function czo() As String
        Return NameOf(czo)
    End Function
    Friend Shared Function czp() As String
        Return NameOf(czp)
    End Function
    Friend Shared Function czq() As String
        Return NameOf(czq)
    End Function
    Friend Shared Function czr() As String
        Return NameOf(czr)
    End Function
    Friend Shared Function czs() As String
        Return NameOf(czs)
    End Function
    Friend Shared Function czt() As String
        Return NameOf(czt)
    End Function
    Friend Shared Function czu() As String
        Return NameOf(czu)
    End Function
    Friend Shared Function dab() As String
        Return NameOf(dab)
    End Function
    Friend Shared Function dac() As String
        Return NameOf(dac)
    End Function
    Friend Shared Function dad() As String
        Return NameOf(dad)
    End Function
    Friend Shared Function dae() As String
        Return NameOf(dae)
    End Function
    Friend Shared Function daf() As String
        Return NameOf(daf)
    End Function
    Friend Shared Function dag() As String
        Return NameOf(dag)
    End Function
    Friend Shared Function dah() As String
        Return NameOf(dah)
    End Function
    Friend Shared Function dai() As String
        Return NameOf(dai)
    End Function
    Friend Shared Function daj() As String
        Return NameOf(daj)
    End Function
    Friend Shared Function dak() As String
        Return NameOf(dak)
    End Function
    Friend Shared Function dal() As String
        Return NameOf(dal)
    End Function
    Friend Shared Function dam() As String
        Return NameOf(dam)
    End Function
    Friend Shared Function dan() As String
        Return NameOf(dan)
    End Function
    Friend Shared Function dao() As String
        Return NameOf(dao)
    End Function
    Friend Shared Function dap() As String
        Return NameOf(dap)
    End Function
    Friend Shared Function daq() As String
        Return NameOf(daq)
    End Function
    Friend Shared Function dar() As String
        Return NameOf(dar)
    End Function
    Friend Shared Function das() As String
        Return NameOf(das)
    End Function
    Friend Shared Function dat() As String
        Return NameOf(dat)
    End Function
    Friend Shared Function dau() As String
        Return NameOf(dau)
    End Function
    Friend Shared Function dav() As String
        Return NameOf(dav)
    End Function
    Friend Shared Function daw() As String
        Return NameOf(daw)
    End Function
    Friend Shared Function dax() As String
        Return NameOf(dax)
    End Function
    Friend Shared Function day() As String
        Return NameOf(day)
    End Function
    Friend Shared Function daz() As String
        Return NameOf(daz)
    End Function
    Friend Shared Function dba() As String
        Return NameOf(dba)
    End Function
    Friend Shared Function dbb() As String
        Return NameOf(dbb)
    End Function
    Friend Shared Function dbc() As String
        Return NameOf(dbc)
    End Function
    Friend Shared Function dbd() As String
        Return NameOf(dbd)
    End Function
    Friend Shared Function dbe() As String
        Return NameOf(dbe)
    End Function
    Friend Shared Function dbf() As String
        Return NameOf(dbf)
    End Function
    Friend Shared Function dbg() As String
        Return NameOf(dbg)
    End Function
    Friend Shared Function dbh() As String
        Return NameOf(dbh)
    End Function
    Friend Shared Function dbi() As String
        Return NameOf(dbi)
    End Function
    Friend Shared Function dbj() As String
        Return NameOf(dbj)
    End Function
    Friend Shared Function dbk() As String
        Return NameOf(dbk)
    End Function
    Friend Shared Function dbl() As String
        Return NameOf(dbl)
    End Function
    Friend Shared Function dbm() As String
        Return NameOf(dbm)
    End Function
    Friend Shared Function dbn() As String
        Return NameOf(dbn)
    End Function
    Friend Shared Function dbo() As String
        Return NameOf(dbo)
    End Function
    Friend Shared Function dbp() As String
        Return NameOf(dbp)
    End Function
    Friend Shared Function dbq() As String
        Return NameOf(dbq)
    End Function
    Friend Shared Function dbr() As String
        Return NameOf(dbr)
    End Function
    Friend Shared Function dbs() As String
        Return NameOf(dbs)
    End Function
    Friend Shared Function dbt() As String
        Return NameOf(dbt)
    End Function
    Friend Shared Function dbu() As String
        Return NameOf(dbu)
    End Function
    Friend Shared Function dbv() As String
        Return NameOf(dbv)
    End Function
    Friend Shared Function dbw() As String
        Return NameOf(dbw)
    End Function
    Friend Shared Function dbx() As String
        Return NameOf(dbx)
    End Function
    Friend Shared Function dby() As String
        Return NameOf(dby)
    End Function
    Friend Shared Function dbz() As String
        Return NameOf(dbz)
    End Function
    Friend Shared Function dca() As String
        Return NameOf(dca)
    End Function
    Friend Shared Function dcb() As String
        Return NameOf(dcb)
    End Function
    Friend Shared Function dcc() As String
        Return NameOf(dcc)
    End Function
    Friend Shared Function dcd() As String
        Return NameOf(dcd)
    End Function
    Friend Shared Function dce() As String
        Return NameOf(dce)
    End Function
    Friend Shared Function dcf() As String
        Return NameOf(dcf)
    End Function
    Friend Shared Function dcg() As String
        Return NameOf(dcg)
    End Function
    Friend Shared Function dch() As String
        Return NameOf(dch)
    End Function
    Friend Shared Function dci() As String
        Return NameOf(dci)
    End Function
    Friend Shared Function dcj() As String
        Return NameOf(dcj)
    End Function
    Friend Shared Function dck() As String
        Return NameOf(dck)
    End Function
    Friend Shared Function dcl() As String
        Return NameOf(dcl)
    End Function
    Friend Shared Function dcm() As String
        Return NameOf(dcm)
    End Function
    Friend Shared Function dcn() As String
        Return NameOf(dcn)
    End Function
    Friend Shared Function dco() As String
        Return NameOf(dco)
    End Function
    Friend Shared Function dcp() As String
        Return NameOf(dcp)
    End Function
    Friend Shared Function dcq() As String
        Return NameOf(dcq)
    End Function
    Friend Shared Function dcr() As String
        Return NameOf(dcr)
    End Function
    Friend Shared Function dcs() As String
        Return NameOf(dcs)
    End Function
    Friend Shared Function dct() As String
        Return NameOf(dct)
    End Function
    Friend Shared Function dcu() As String
        Return NameOf(dcu)
    End Function
    Friend Shared Function dcv() As String
        Return NameOf(dcv)
    End Function
    Friend Shared Function dcw() As String
        Return NameOf(dcw)
    End Function
    Friend Shared Function dcx() As String
        Return NameOf(dcx)
    End Function
    Friend Shared Function dcy() As String
        Return NameOf(dcy)
    End Function
    Friend Shared Function dcz() As String
        Return NameOf(dcz)
    End Function
    Friend Shared Function dda() As String
        Return NameOf(dda)
    End Function
    Friend Shared Function ddb() As String
        Return NameOf(ddb)
    End Function
    Friend Shared Function ddc() As String
        Return NameOf(ddc)
    End Function
    Friend Shared Function ddd() As String
        Return NameOf(ddd)
    End Function
    Friend Shared Function dde() As String
        Return NameOf(dde)
    End Function
    Friend Shared Function ddf() As String
        Return NameOf(ddf)
    End Function
    Friend Shared Function ddg() As String
        Return NameOf(ddg)
    End Function
    Friend Shared Function ddh() As String
        Return NameOf(ddh)
    End Function
    Friend Shared Function ddi() As String
        Return NameOf(ddi)
    End Function
    Friend Shared Function ddj() As String
        Return NameOf(ddj)
    End Function
    Friend Shared Function ddk() As String
        Return NameOf(ddk)
    End Function
    Friend Shared Function ddl() As String
        Return NameOf(ddl)
    End Function
    Friend Shared Function ddm() As String
        Return NameOf(ddm)
    End Function
    Friend Shared Function ddn() As String
        Return NameOf(ddn)
    End Function
    Friend Shared Function ddo() As String
        Return NameOf(ddo)
    End Function
    Friend Shared Function ddp() As String
        Return NameOf(ddp)
    End Function
    Friend Shared Function ddq() As String
        Return NameOf(ddq)
    End Function
    Friend Shared Function ddr() As String
        Return NameOf(ddr)
    End Function
    Friend Shared Function dds() As String
        Return NameOf(dds)
    End Function
    Friend Shared Function ddt() As String
        Return NameOf(ddt)
    End Function
    Friend Shared Function ddu() As String
        Return NameOf(ddu)
    End Function
    Friend Shared Function ddv() As String
        Return NameOf(ddv)
    End Function
    Friend Shared Function ddw() As String
        Return NameOf(ddw)
    End Function
    Friend Shared Function ddx() As String
        Return NameOf(ddx)
    End Function
    Friend Shared Function ddy() As String
        Return NameOf(ddy)
    End Function
    Friend Shared Function ddz() As String
        Return NameOf(ddz)
    End Function
    Friend Shared Function dea() As String
        Return NameOf(dea)
    End Function
    Friend Shared Function deb() As String
        Return NameOf(deb)
    End Function
    Friend Shared Function dec() As String
        Return NameOf(dec)
    End Function
    Friend Shared Function ded() As String
        Return NameOf(ded)
    End Function
    Friend Shared Function dee() As String
        Return NameOf(dee)
    End Function
    Friend Shared Function def() As String
        Return NameOf(def)
    End Function
    Friend Shared Function deg() As String
        Return NameOf(deg)
    End Function
    Friend Shared Function deh() As String
        Return NameOf(deh)
    End Function
    Friend Shared Function dei() As String
        Return NameOf(dei)
    End Function
    Friend Shared Function dej() As String
        Return NameOf(dej)
    End Function
    Friend Shared Function dek() As String
        Return NameOf(dek)
    End Function
    Friend Shared Function del() As String
        Return NameOf(del)
    End Function
    Friend Shared Function dem() As String
        Return NameOf(dem)
    End Function
    Friend Shared Function den() As String
        Return NameOf(den)
    End Function
    Friend Shared Function deo() As String
        Return NameOf(deo)
    End Function
    Friend Shared Function dep() As String
        Return NameOf(dep)
    End Function
    Friend Shared Function deq() As String
        Return NameOf(deq)
    End Function
    Friend Shared Function der() As String
        Return NameOf(der)
    End Function
    Friend Shared Function des() As String
        Return NameOf(des)
    End Function
    Friend Shared Function det() As String
        Return NameOf(det)
    End Function
    Friend Shared Function deu() As String
        Return NameOf(deu)
    End Function
    Friend Shared Function dev() As String
        Return NameOf(dev)
    End Function
    Friend Shared Function dew() As String
        Return NameOf(dew)
    End Function
    Friend Shared Function dex() As String
        Return NameOf(dex)
    End Function
    Friend Shared Function dey() As String
        Return NameOf(dey)
    End Function
    Friend Shared Function dez() As String
        Return NameOf(dez)
    End Function
    ''' <summary>A placeholder in the form its reader needs (the report's page size, a number); not the hidden text.</summary>
    Friend Shared Function dfa() As String
        Return "0"
    End Function
    Friend Shared Function dfb() As String
        Return NameOf(dfb)
    End Function
    Friend Shared Function dfc() As String
        Return NameOf(dfc)
    End Function
    Friend Shared Function dfd() As String
        Return NameOf(dfd)
    End Function
    Friend Shared Function dfe() As String
        Return NameOf(dfe)
    End Function
    Friend Shared Function dff() As String
        Return NameOf(dff)
    End Function
    Friend Shared Function dfg() As String
        Return NameOf(dfg)
    End Function
    Friend Shared Function dfh() As String
        Return NameOf(dfh)
    End Function
    Friend Shared Function dfi() As String
        Return NameOf(dfi)
    End Function
    Friend Shared Function dfj() As String
        Return NameOf(dfj)
    End Function
    Friend Shared Function dfk() As String
        Return NameOf(dfk)
    End Function
    Friend Shared Function dfl() As String
        Return NameOf(dfl)
    End Function
    Friend Shared Function dfm() As String
        Return NameOf(dfm)
    End Function
    Friend Shared Function dfn() As String
        Return NameOf(dfn)
    End Function
    Friend Shared Function dfo() As String
        Return NameOf(dfo)
    End Function
    Friend Shared Function dfp() As String
        Return NameOf(dfp)
    End Function
    Friend Shared Function dfq() As String
        Return NameOf(dfq)
    End Function
    Friend Shared Function dhk() As String
        Return NameOf(dhk)
    End Function
    Friend Shared Function dik() As String
        Return NameOf(dik)
    End Function
    Friend Shared Function dil() As String
        Return NameOf(dil)
    End Function
    Friend Shared Function dio() As String
        Return NameOf(dio)
    End Function
    Friend Shared Function djt() As String
        Return NameOf(djt)
    End Function
    Friend Shared Function dkj() As String
        Return NameOf(dkj)
    End Function
    Friend Shared Function dkk() As String
        Return NameOf(dkk)
    End Function
    Friend Shared Function dku() As String
        Return NameOf(dku)
    End Function
    Friend Shared Function dkv() As String
        Return NameOf(dkv)
    End Function
    Friend Shared Function dkw() As String
        Return NameOf(dkw)
    End Function
    Friend Shared Function dkx() As String
        Return NameOf(dkx)
    End Function
    Friend Shared Function dll() As String
        Return NameOf(dll)
    End Function
    Friend Shared Function dmd() As String
        Return NameOf(dmd)
    End Function
    Friend Shared Function dnf() As String
        Return NameOf(dnf)
    End Function
    Friend Shared Function dos() As String
        Return NameOf(dos)
    End Function
    Friend Shared Function dpw() As String
        Return NameOf(dpw)
    End Function
    Friend Shared Function dqa() As String
        Return NameOf(dqa)
    End Function
    Friend Shared Function dqc() As String
        Return NameOf(dqc)
    End Function
    Friend Shared Function dqd() As String
        Return NameOf(dqd)
    End Function
    Friend Shared Function dqe() As String
        Return NameOf(dqe)
    End Function
    Friend Shared Function drq() As String
        Return NameOf(drq)
    End Function
    Friend Shared Function drr() As String
        Return NameOf(drr)
    End Function
    Friend Shared Function drw() As String
        Return NameOf(drw)
    End Function
    Friend Shared Function dti() As String
        Return NameOf(dti)
    End Function
    Friend Shared Function dtk() As String
        Return NameOf(dtk)
    End Function
    Friend Shared Function dtm() As String
        Return NameOf(dtm)
    End Function
    Friend Shared Function dtv() As String
        Return NameOf(dtv)
    End Function
    Friend Shared Function dtw() As String
        Return NameOf(dtw)
    End Function
    Friend Shared Function dty() As String
        Return NameOf(dty)
    End Function
    Friend Shared Function dym() As String
        Return NameOf(dym)
    End Function
    Friend Shared Function dyn() As String
        Return NameOf(dyn)
    End Function
    Friend Shared Function dyo() As String
        Return NameOf(dyo)
    End Function
    Friend Shared Function dyp() As String
        Return NameOf(dyp)
    End Function
    Friend Shared Function dyq() As String
        Return NameOf(dyq)
    End Function
    Friend Shared Function dys() As String
        Return NameOf(dys)
    End Function
    Friend Shared Function dyt() As String
        Return NameOf(dyt)
    End Function
    Friend Shared Function ebh() As String
        Return NameOf(ebh)
    End Function
    Friend Shared Function ebi() As String
        Return NameOf(ebi)
    End Function
    Friend Shared Function ebj() As String
        Return NameOf(ebj)
    End Function
    Friend Shared Function ebp() As String
        Return NameOf(ebp)
    End Function
    Friend Shared Function ebs() As String
        Return NameOf(ebs)
    End Function
    Friend Shared Function eda() As String
        Return NameOf(eda)
    End Function
    Friend Shared Function eew() As String
        Return NameOf(eew)
    End Function
    Friend Shared Function efv() As String
        Return NameOf(efv)
    End Function
    Friend Shared Function ehe() As String
        Return NameOf(ehe)
    End Function
    Friend Shared Function ehf() As String
        Return NameOf(ehf)
    End Function
    Friend Shared Function ehg() As String
        Return NameOf(ehg)
    End Function
    Friend Shared Function ehh() As String
        Return NameOf(ehh)
    End Function
    Friend Shared Function ehi() As String
        Return NameOf(ehi)
    End Function
    Friend Shared Function ehj() As String
        Return NameOf(ehj)
    End Function
    Friend Shared Function ehk() As String
        Return NameOf(ehk)
    End Function
    Friend Shared Function ehl() As String
        Return NameOf(ehl)
    End Function
    Friend Shared Function ehm() As String
        Return NameOf(ehm)
    End Function
    Friend Shared Function ehn() As String
        Return NameOf(ehn)
    End Function
    Friend Shared Function eho() As String
        Return NameOf(eho)
    End Function
    Friend Shared Function ehq() As String
        Return NameOf(ehq)
    End Function
    Friend Shared Function ehr() As String
        Return NameOf(ehr)
    End Function
    Friend Shared Function ehs() As String
        Return NameOf(ehs)
    End Function
    Friend Shared Function eht() As String
        Return NameOf(eht)
    End Function
    Friend Shared Function ehu() As String
        Return NameOf(ehu)
    End Function
    Friend Shared Function ehv() As String
        Return NameOf(ehv)
    End Function
    Friend Shared Function ehw() As String
        Return NameOf(ehw)
    End Function
    Friend Shared Function ehx() As String
        Return NameOf(ehx)
    End Function
    Friend Shared Function ehy() As String
        Return NameOf(ehy)
    End Function
    Friend Shared Function ehz() As String
        Return NameOf(ehz)
    End Function
    Friend Shared Function eia() As String
        Return NameOf(eia)
    End Function
    Friend Shared Function eib() As String
        Return NameOf(eib)
    End Function
    Friend Shared Function eic() As String
        Return NameOf(eic)
    End Function
    Friend Shared Function eid() As String
        Return NameOf(eid)
    End Function
    Friend Shared Function eie() As String
        Return NameOf(eie)
    End Function
    Friend Shared Function eif() As String
        Return NameOf(eif)
    End Function
    Friend Shared Function eig() As String
        Return NameOf(eig)
    End Function
    Friend Shared Function eih() As String
        Return NameOf(eih)
    End Function
    Friend Shared Function eii() As String
        Return NameOf(eii)
    End Function
    Friend Shared Function eij() As String
        Return NameOf(eij)
    End Function
    Friend Shared Function eik() As String
        Return NameOf(eik)
    End Function
    Friend Shared Function eil() As String
        Return NameOf(eil)
    End Function
    Friend Shared Function eim() As String
        Return NameOf(eim)
    End Function
    Friend Shared Function ein() As String
        Return NameOf(ein)
    End Function
    Friend Shared Function eio() As String
        Return NameOf(eio)
    End Function
    Friend Shared Function eip() As String
        Return NameOf(eip)
    End Function
    Friend Shared Function eiq() As String
        Return NameOf(eiq)
    End Function
    Friend Shared Function eir() As String
        Return NameOf(eir)
    End Function
    Friend Shared Function eis() As String
        Return NameOf(eis)
    End Function
    Friend Shared Function eit() As String
        Return NameOf(eit)
    End Function
    Friend Shared Function eiu() As String
        Return NameOf(eiu)
    End Function
    Friend Shared Function eiv() As String
        Return NameOf(eiv)
    End Function
    Friend Shared Function eiw() As String
        Return NameOf(eiw)
    End Function
    Friend Shared Function eix() As String
        Return NameOf(eix)
    End Function
    Friend Shared Function eiy() As String
        Return NameOf(eiy)
    End Function
    Friend Shared Function eiz() As String
        Return NameOf(eiz)
    End Function
    Friend Shared Function eja() As String
        Return NameOf(eja)
    End Function
    Friend Shared Function ejb() As String
        Return NameOf(ejb)
    End Function
    Friend Shared Function ejc() As String
        Return NameOf(ejc)
    End Function
    Friend Shared Function ejd() As String
        Return NameOf(ejd)
    End Function
    Friend Shared Function ejf() As String
        Return NameOf(ejf)
    End Function
    Friend Shared Function ejk() As String
        Return NameOf(ejk)
    End Function
    Friend Shared Function ejm() As String
        Return NameOf(ejm)
    End Function
    Friend Shared Function ejp() As String
        Return NameOf(ejp)
    End Function
    Friend Shared Function eke() As String
        Return NameOf(eke)
    End Function
    Friend Shared Function emr() As String
        Return NameOf(emr)
    End Function
    Friend Shared Function ems() As String
        Return NameOf(ems)
    End Function
    Friend Shared Function emt() As String
        Return NameOf(emt)
    End Function
    Friend Shared Function enk() As String
        Return NameOf(enk)
    End Function
    Friend Shared Function eqm() As String
        Return NameOf(eqm)
    End Function
    Friend Shared Function eqn() As String
        Return NameOf(eqn)
    End Function
    Friend Shared Function eqo() As String
        Return NameOf(eqo)
    End Function
    Friend Shared Function eqp() As String
        Return NameOf(eqp)
    End Function
    Friend Shared Function eqq() As String
        Return NameOf(eqq)
    End Function
    Friend Shared Function eqr() As String
        Return NameOf(eqr)
    End Function
    Friend Shared Function eqs() As String
        Return NameOf(eqs)
    End Function
    Friend Shared Function eqt() As String
        Return NameOf(eqt)
    End Function
    Friend Shared Function equ() As String
        Return NameOf(equ)
    End Function
    Friend Shared Function eqv() As String
        Return NameOf(eqv)
    End Function
    Friend Shared Function eqw() As String
        Return NameOf(eqw)
    End Function
    Friend Shared Function eqx() As String
        Return NameOf(eqx)
    End Function
    Friend Shared Function erc() As String
        Return NameOf(erc)
    End Function
    Friend Shared Function erf() As String
        Return NameOf(erf)
    End Function
    Friend Shared Function erg() As String
        Return NameOf(erg)
    End Function
    Friend Shared Function erh() As String
        Return NameOf(erh)
    End Function
    Friend Shared Function erm() As String
        Return NameOf(erm)
    End Function
    Friend Shared Function ern() As String
        Return NameOf(ern)
    End Function
    Friend Shared Function ero() As String
        Return NameOf(ero)
    End Function
    Friend Shared Function erp() As String
        Return NameOf(erp)
    End Function
    Friend Shared Function erq() As String
        Return NameOf(erq)
    End Function
    Friend Shared Function err() As String
        Return NameOf(err)
    End Function
    Friend Shared Function ers() As String
        Return NameOf(ers)
    End Function
    Friend Shared Function ert() As String
        Return NameOf(ert)
    End Function
    Friend Shared Function eru() As String
        Return NameOf(eru)
    End Function
    Friend Shared Function erv() As String
        Return NameOf(erv)
    End Function
    Friend Shared Function erw() As String
        Return NameOf(erw)
    End Function
    Friend Shared Function erx() As String
        Return NameOf(erx)
    End Function
    Friend Shared Function ery() As String
        Return NameOf(ery)
    End Function
    Friend Shared Function erz() As String
        Return NameOf(erz)
    End Function
    Friend Shared Function esa() As String
        Return NameOf(esa)
    End Function
    Friend Shared Function esb() As String
        Return NameOf(esb)
    End Function
    Friend Shared Function esc() As String
        Return NameOf(esc)
    End Function
    Friend Shared Function esf() As String
        Return NameOf(esf)
    End Function
    Friend Shared Function esj() As String
        Return NameOf(esj)
    End Function
    Friend Shared Function esk() As String
        Return NameOf(esk)
    End Function
    Friend Shared Function esl() As String
        Return NameOf(esl)
    End Function
    Friend Shared Function esn() As String
        Return NameOf(esn)
    End Function
    Friend Shared Function esq() As String
        Return NameOf(esq)
    End Function
    Friend Shared Function esr() As String
        Return NameOf(esr)
    End Function
    Friend Shared Function est() As String
        Return NameOf(est)
    End Function
    Friend Shared Function esw() As String
        Return NameOf(esw)
    End Function
    Friend Shared Function eta() As String
        Return NameOf(eta)
    End Function
    Friend Shared Function etc() As String
        Return NameOf(etc)
    End Function
    Friend Shared Function fla() As String
        Return NameOf(fla)
    End Function
    Friend Shared Function foc() As String
        Return NameOf(foc)
    End Function
    Friend Shared Function fod() As String
        Return NameOf(fod)
    End Function
    Friend Shared Function fqq() As String
        Return NameOf(fqq)
    End Function
    Friend Shared Function fqr() As String
        Return NameOf(fqr)
    End Function
    Friend Shared Function fqs() As String
        Return NameOf(fqs)
    End Function
    Friend Shared Function fqt() As String
        Return NameOf(fqt)
    End Function
    Friend Shared Function fqu() As String
        Return NameOf(fqu)
    End Function
    Friend Shared Function fqv() As String
        Return NameOf(fqv)
    End Function
    Friend Shared Function fqw() As String
        Return NameOf(fqw)
    End Function
    Friend Shared Function fqx() As String
        Return NameOf(fqx)
    End Function
    Friend Shared Function fqz() As String
        Return NameOf(fqz)
    End Function
    Friend Shared Function fwa() As String
        Return NameOf(fwa)
    End Function
    Friend Shared Function fwb() As String
        Return NameOf(fwb)
    End Function
    Friend Shared Function fwc() As String
        Return NameOf(fwc)
    End Function
    Friend Shared Function fwd() As String
        Return NameOf(fwd)
    End Function
    Friend Shared Function fwe() As String
        Return NameOf(fwe)
    End Function
    Friend Shared Function fwf() As String
        Return NameOf(fwf)
    End Function
    Friend Shared Function fwg() As String
        Return NameOf(fwg)
    End Function
    Friend Shared Function fwh() As String
        Return NameOf(fwh)
    End Function
    Friend Shared Function fwi() As String
        Return NameOf(fwi)
    End Function
    Friend Shared Function fwj() As String
        Return NameOf(fwj)
    End Function
    Friend Shared Function fwk() As String
        Return NameOf(fwk)
    End Function
    Friend Shared Function fwl() As String
        Return NameOf(fwl)
    End Function
    Friend Shared Function fwm() As String
        Return NameOf(fwm)
    End Function
    Friend Shared Function fwn() As String
        Return NameOf(fwn)
    End Function
    Friend Shared Function gfr() As String
        Return NameOf(gfr)
    End Function
    Friend Shared Function gfs() As String
        Return NameOf(gfs)
    End Function
    Friend Shared Function gft() As String
        Return NameOf(gft)
    End Function
    Friend Shared Function gfu() As String
        Return NameOf(gfu)
    End Function
    Friend Shared Function gfv() As String
        Return NameOf(gfv)
    End Function
    Friend Shared Function gfw() As String
        Return NameOf(gfw)
    End Function
    Friend Shared Function gfx() As String
        Return NameOf(gfx)
    End Function
    Friend Shared Function ghp() As String
        Return NameOf(ghp)
    End Function
    Friend Shared Function ght() As String
        Return NameOf(ght)
    End Function
    Friend Shared Function ghu() As String
        Return NameOf(ghu)
    End Function
    Friend Shared Function gia() As String
        Return NameOf(gia)
    End Function
    Friend Shared Function gic() As String
        Return NameOf(gic)
    End Function
    Friend Shared Function gih() As String
        Return NameOf(gih)
    End Function
    Friend Shared Function gii() As String
        Return NameOf(gii)
    End Function
    Friend Shared Function lg_l_BookMark() As String
        Return NameOf(lg_l_BookMark)
    End Function
    Friend Shared Function lg_l_ErrorCode() As String
        Return NameOf(lg_l_ErrorCode)
    End Function
    Friend Shared Function lg_l_ErrorMsg() As String
        Return NameOf(lg_l_ErrorMsg)
    End Function
    Friend Shared Function lg_l_Message() As String
        Return NameOf(lg_l_Message)
    End Function
    Friend Shared Function lg_varAttachmentname() As String
        Return NameOf(lg_varAttachmentname)
    End Function
    Friend Shared Function lg_varwmviversion() As String
        Return NameOf(lg_varwmviversion)
    End Function
    Friend Shared Function ªЦ() As String
        Return NameOf(ªЦ)
    End Function
    Friend Shared Function ªЬ() As String
        Return NameOf(ªЬ)
    End Function
    Friend Shared Function ªж() As String
        Return NameOf(ªж)
    End Function
    Friend Shared Function ªз() As String
        Return NameOf(ªз)
    End Function
    Friend Shared Function ªр() As String
        Return NameOf(ªр)
    End Function
    Friend Shared Function ªс() As String
        Return NameOf(ªс)
    End Function
    Friend Shared Function ªт() As String
        Return NameOf(ªт)
    End Function
    Friend Shared Function ªу() As String
        Return NameOf(ªу)
    End Function
    Friend Shared Function ªф() As String
        Return NameOf(ªф)
    End Function
    Friend Shared Function ªч() As String
        Return NameOf(ªч)
    End Function
    Friend Shared Function ªш() As String
        Return NameOf(ªш)
    End Function
    Friend Shared Function ªъ() As String
        Return NameOf(ªъ)
    End Function
    Friend Shared Function Ә() As String
        Return NameOf(Ә)
    End Function
    Friend Shared Function Ө() As String
        Return NameOf(Ө)
    End Function

    Friend Shared Function djm() As String
        Return NameOf(djm)
    End Function
    Friend Shared Function djq() As String
        Return NameOf(djq)
    End Function
    Friend Shared Function ech() As String
        Return NameOf(ech)
    End Function
    Friend Shared Function gap() As String
        Return NameOf(gap)
    End Function
    Friend Shared Function gaq() As String
        Return NameOf(gaq)
    End Function
    Friend Shared Function gar() As String
        Return NameOf(gar)
    End Function
    Friend Shared Function gas() As String
        Return NameOf(gas)
    End Function
    Friend Shared Function gat() As String
        Return NameOf(gat)
    End Function
    Friend Shared Function gau() As String
        Return NameOf(gau)
    End Function
    Friend Shared Function gav() As String
        Return NameOf(gav)
    End Function
    Friend Shared Function gaw() As String
        Return NameOf(gaw)
    End Function
    Friend Shared Function gax() As String
        Return NameOf(gax)
    End Function
    Friend Shared Function gay() As String
        Return NameOf(gay)
    End Function
    Friend Shared Function gaz() As String
        Return NameOf(gaz)
    End Function
    Friend Shared Function gba() As String
        Return NameOf(gba)
    End Function
    Friend Shared Function gbb() As String
        Return NameOf(gbb)
    End Function
    Friend Shared Function ι() As String
        Return NameOf(ι)
    End Function
    Friend Shared Function μ() As String
        Return NameOf(μ)
    End Function
    Friend Shared Function Λ() As String
        Return NameOf(Λ)
    End Function
    ''' <summary>The items page's own name (its designer sets it as ViewName): the name of the list export navigator's
    ''' step that shows it (ExportTaskView's third, StringTable.EncodedText19), which its Next/Back look up.</summary>
    Friend Shared Function Њ() As String
        Return Global.App.Strings.StringTable.EncodedText19()
    End Function
    Friend Shared Function Ώ() As String
        Return NameOf(Ώ)
    End Function
    Friend Shared Function Γ() As String
        Return NameOf(Γ)
    End Function
    Friend Shared Function Δ() As String
        Return NameOf(Δ)
    End Function
    Friend Shared Function Ε() As String
        Return NameOf(Ε)
    End Function
    Friend Shared Function Η() As String
        Return NameOf(Η)
    End Function
    Friend Shared Function Θ() As String
        Return NameOf(Θ)
    End Function
    Friend Shared Function Κ() As String
        Return NameOf(Κ)
    End Function
    Friend Shared Function Ο() As String
        Return NameOf(Ο)
    End Function
    Friend Shared Function Π() As String
        Return NameOf(Π)
    End Function
    Friend Shared Function Љ() As String
        Return NameOf(Љ)
    End Function
    Friend Shared Function Ш() As String
        Return NameOf(Ш)
    End Function
    Friend Shared Function ω() As String
        Return NameOf(ω)
    End Function
    Friend Shared Function ς() As String
        Return NameOf(ς)
    End Function
    ' The activity database's queries of the tree page's data source (ActivityReports.ExportDataSource).
    Friend Shared Function SelectSiteRows() As String
        Return NameOf(SelectSiteRows)
    End Function
    Friend Shared Function SelectListRows() As String
        Return NameOf(SelectListRows)
    End Function
    Friend Shared Function SelectFolderRows() As String
        Return NameOf(SelectFolderRows)
    End Function
    Friend Shared Function SelectItemRows() As String
        Return NameOf(SelectItemRows)
    End Function
    Friend Shared Function SelectErrorCount() As String
        Return NameOf(SelectErrorCount)
    End Function
    Friend Shared Function SelectIgnoredCount() As String
        Return NameOf(SelectIgnoredCount)
    End Function
    Friend Shared Function SelectWarningCount() As String
        Return NameOf(SelectWarningCount)
    End Function
    Friend Shared Function SelectSuccessCount() As String
        Return NameOf(SelectSuccessCount)
    End Function
    Friend Shared Function SelectChildRows() As String
        Return NameOf(SelectChildRows)
    End Function
End Class
End Namespace

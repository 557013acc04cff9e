' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace Forms
    Friend NotInheritable Class StringTable
        Public Shared Function AllOption() As String
            Return NameOf(AllOption)
        End Function
        Public Shared Function AllTasksGroup() As String
            Return NameOf(AllTasksGroup)
        End Function
        Public Shared Function AppName() As String
            Return NameOf(AppName)
        End Function
        Public Shared Function ApplicationKey() As String
            Return NameOf(ApplicationKey)
        End Function
        Public Shared Function BuildTaskInfoMethod() As String
            Return NameOf(BuildTaskInfoMethod)
        End Function
        Public Shared Function ByteSizeBytes() As String
            Return NameOf(ByteSizeBytes)
        End Function
        Public Shared Function ByteSizeGB() As String
            Return NameOf(ByteSizeGB)
        End Function
        Public Shared Function ByteSizeKB() As String
            Return NameOf(ByteSizeKB)
        End Function
        Public Shared Function ByteSizeMB() As String
            Return NameOf(ByteSizeMB)
        End Function
        Public Shared Function ByteSizeSeparator() As String
            Return NameOf(ByteSizeSeparator)
        End Function
        Public Shared Function ByteSizeTB() As String
            Return NameOf(ByteSizeTB)
        End Function
        Public Shared Function CheckActivationMethod() As String
            Return NameOf(CheckActivationMethod)
        End Function
        Public Shared Function CleanupLogSource() As String
            Return NameOf(CleanupLogSource)
        End Function
        Public Shared Function CleanupMessage() As String
            Return NameOf(CleanupMessage)
        End Function
        Public Shared Function ClearErrorMessage() As String
            Return NameOf(ClearErrorMessage)
        End Function
        Public Shared Function ColorAttribute() As String
            Return NameOf(ColorAttribute)
        End Function
        Public Shared Function ColorElementName() As String
            Return NameOf(ColorElementName)
        End Function
        Public Shared Function ColorFileName() As String
            Return NameOf(ColorFileName)
        End Function
        Public Shared Function CreateTemplatesMethod() As String
            Return NameOf(CreateTemplatesMethod)
        End Function
        Public Shared Function DefaultColorName() As String
            Return NameOf(DefaultColorName)
        End Function
        Public Shared Function DeleteTaskAction() As String
            Return NameOf(DeleteTaskAction)
        End Function
        Public Shared Function DomainSeparator() As String
            Return NameOf(DomainSeparator)
        End Function
        Public Shared Function DrawItemCaption() As String
            Return NameOf(DrawItemCaption)
        End Function
        Public Shared Function ElapsedTimeKey() As String
            Return NameOf(ElapsedTimeKey)
        End Function
        Public Shared Function EndTimeKey() As String
            Return NameOf(EndTimeKey)
        End Function
        Public Shared Function EndTimeProperty() As String
            Return NameOf(EndTimeProperty)
        End Function
        Public Shared Function ErrorCaption() As String
            Return NameOf(ErrorCaption)
        End Function
        Public Shared Function ErrorMessageLabel() As String
            Return NameOf(ErrorMessageLabel)
        End Function
        Public Shared Function ExitingMessage() As String
            Return NameOf(ExitingMessage)
        End Function
        Public Shared Function ExpandMessage() As String
            Return NameOf(ExpandMessage)
        End Function
        Public Shared Function FileExtension() As String
            Return NameOf(FileExtension)
        End Function
        Public Shared Function GBSuffix() As String
            Return NameOf(GBSuffix)
        End Function
        Public Shared Function GetSettingsMethod() As String
            Return NameOf(GetSettingsMethod)
        End Function
        Public Shared Function GetTaskPropertiesMethod() As String
            Return NameOf(GetTaskPropertiesMethod)
        End Function
        Public Shared Function GridRowChangedMethod() As String
            Return NameOf(GridRowChangedMethod)
        End Function
        Public Shared Function HelpFileMissingMessage() As String
            Return NameOf(HelpFileMissingMessage)
        End Function
        Public Shared Function HelpFileName() As String
            Return NameOf(HelpFileName)
        End Function
        Public Shared Function IntervalMethod() As String
            Return NameOf(IntervalMethod)
        End Function
        Public Shared Function IsTaskRunningCaption() As String
            Return NameOf(IsTaskRunningCaption)
        End Function
        Public Shared Function LicenseQuotaPrefix() As String
            Return NameOf(LicenseQuotaPrefix)
        End Function
        Public Shared Function LicenseTypeCorporate() As String
            Return NameOf(LicenseTypeCorporate)
        End Function
        Public Shared Function LicenseTypeRelease() As String
            Return NameOf(LicenseTypeRelease)
        End Function
        Public Shared Function LicenseTypeSite() As String
            Return NameOf(LicenseTypeSite)
        End Function
        Public Shared Function LicenseTypeTrial() As String
            Return NameOf(LicenseTypeTrial)
        End Function
        Public Shared Function LicenseTypeUnlimited() As String
            Return NameOf(LicenseTypeUnlimited)
        End Function
        Public Shared Function LoadColorOptionsError() As String
            Return NameOf(LoadColorOptionsError)
        End Function
        Public Shared Function LockImageKey() As String
            Return NameOf(LockImageKey)
        End Function
        Public Shared Function LockKey() As String
            Return NameOf(LockKey)
        End Function
        Public Shared Function LogSource() As String
            Return NameOf(LogSource)
        End Function
        Public Shared Function MBSuffix() As String
            Return NameOf(MBSuffix)
        End Function
        Public Shared Function MetadataColumn1() As String
            Return NameOf(MetadataColumn1)
        End Function
        Public Shared Function MetadataColumn10() As String
            Return NameOf(MetadataColumn10)
        End Function
        Public Shared Function MetadataColumn11() As String
            Return NameOf(MetadataColumn11)
        End Function
        Public Shared Function MetadataColumn12() As String
            Return NameOf(MetadataColumn12)
        End Function
        Public Shared Function MetadataColumn13() As String
            Return NameOf(MetadataColumn13)
        End Function
        Public Shared Function MetadataColumn14() As String
            Return NameOf(MetadataColumn14)
        End Function
        Public Shared Function MetadataColumn15() As String
            Return NameOf(MetadataColumn15)
        End Function
        Public Shared Function MetadataColumn2() As String
            Return NameOf(MetadataColumn2)
        End Function
        Public Shared Function MetadataColumn3() As String
            Return NameOf(MetadataColumn3)
        End Function
        Public Shared Function MetadataColumn4() As String
            Return NameOf(MetadataColumn4)
        End Function
        Public Shared Function MetadataColumn5() As String
            Return NameOf(MetadataColumn5)
        End Function
        Public Shared Function MetadataColumn6() As String
            Return NameOf(MetadataColumn6)
        End Function
        Public Shared Function MetadataColumn7() As String
            Return NameOf(MetadataColumn7)
        End Function
        Public Shared Function MetadataColumn8() As String
            Return NameOf(MetadataColumn8)
        End Function
        Public Shared Function MetadataColumn9() As String
            Return NameOf(MetadataColumn9)
        End Function
        Public Shared Function MetadataFormat1() As String
            Return NameOf(MetadataFormat1)
        End Function
        Public Shared Function MetadataFormat10() As String
            Return NameOf(MetadataFormat10)
        End Function
        Public Shared Function MetadataFormat11() As String
            Return NameOf(MetadataFormat11)
        End Function
        Public Shared Function MetadataFormat12() As String
            Return NameOf(MetadataFormat12)
        End Function
        Public Shared Function MetadataFormat13() As String
            Return NameOf(MetadataFormat13)
        End Function
        Public Shared Function MetadataFormat14() As String
            Return NameOf(MetadataFormat14)
        End Function
        Public Shared Function MetadataFormat15() As String
            Return NameOf(MetadataFormat15)
        End Function
        Public Shared Function MetadataFormat2() As String
            Return NameOf(MetadataFormat2)
        End Function
        Public Shared Function MetadataFormat3() As String
            Return NameOf(MetadataFormat3)
        End Function
        Public Shared Function MetadataFormat4() As String
            Return NameOf(MetadataFormat4)
        End Function
        Public Shared Function MetadataFormat5() As String
            Return NameOf(MetadataFormat5)
        End Function
        Public Shared Function MetadataFormat6() As String
            Return NameOf(MetadataFormat6)
        End Function
        Public Shared Function MetadataFormat7() As String
            Return NameOf(MetadataFormat7)
        End Function
        Public Shared Function MetadataFormat8() As String
            Return NameOf(MetadataFormat8)
        End Function
        Public Shared Function MetadataFormat9() As String
            Return NameOf(MetadataFormat9)
        End Function
        Public Shared Function NameAttribute() As String
            Return NameOf(NameAttribute)
        End Function
        Public Shared Function NameColumnName() As String
            Return NameOf(NameColumnName)
        End Function
        Public Shared Function OnShownError() As String
            Return NameOf(OnShownError)
        End Function
        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Public Shared Function PlaceholderRow() As String
            Return NameOf(PlaceholderRow)
        End Function
        Public Shared Function ProcessCheckCaption() As String
            Return NameOf(ProcessCheckCaption)
        End Function
        Public Shared Function ProcessExitCaption() As String
            Return NameOf(ProcessExitCaption)
        End Function
        Public Shared Function ProxySettingsFileName() As String
            Return NameOf(ProxySettingsFileName)
        End Function
        Public Shared Function QuotaExceededText() As String
            Return NameOf(QuotaExceededText)
        End Function
        Public Shared Function QuotaFontName() As String
            Return NameOf(QuotaFontName)
        End Function
        Public Shared Function ReadOnlySuffix() As String
            Return NameOf(ReadOnlySuffix)
        End Function
        Public Shared Function ReadyMessage() As String
            Return NameOf(ReadyMessage)
        End Function
        Public Shared Function ReadyStatus() As String
            Return NameOf(ReadyStatus)
        End Function
        Public Shared Function RemarksKey() As String
            Return NameOf(RemarksKey)
        End Function
        Public Shared Function RepeatIntervalKey() As String
            Return NameOf(RepeatIntervalKey)
        End Function
        Public Shared Function ReportSeparator() As String
            Return NameOf(ReportSeparator)
        End Function
        Public Shared Function ScanDirectoryCaption() As String
            Return NameOf(ScanDirectoryCaption)
        End Function
        Public Shared Function ScheduleLogSource() As String
            Return NameOf(ScheduleLogSource)
        End Function
        Public Shared Function ScheduleTaskName() As String
            Return NameOf(ScheduleTaskName)
        End Function
        Public Shared Function SchedulerModeProperty() As String
            Return NameOf(SchedulerModeProperty)
        End Function
        Public Shared Function SchedulerModeValue() As String
            Return NameOf(SchedulerModeValue)
        End Function
        Public Shared Function SchedulerProgId() As String
            Return NameOf(SchedulerProgId)
        End Function
        Public Shared Function SectionEightAction() As String
            Return NameOf(SectionEightAction)
        End Function
        Public Shared Function SectionElevenAction() As String
            Return NameOf(SectionElevenAction)
        End Function
        Public Shared Function SectionFiveAction() As String
            Return NameOf(SectionFiveAction)
        End Function
        Public Shared Function SectionFiveArgument() As String
            Return NameOf(SectionFiveArgument)
        End Function
        Public Shared Function SectionFourAction() As String
            Return NameOf(SectionFourAction)
        End Function
        Public Shared Function SectionNineAction() As String
            Return NameOf(SectionNineAction)
        End Function
        Public Shared Function SectionOneAction() As String
            Return NameOf(SectionOneAction)
        End Function
        Public Shared Function SectionSevenAction() As String
            Return NameOf(SectionSevenAction)
        End Function
        Public Shared Function SectionSixAction() As String
            Return NameOf(SectionSixAction)
        End Function
        Public Shared Function SectionTenAction() As String
            Return NameOf(SectionTenAction)
        End Function
        Public Shared Function SectionThreeAction() As String
            Return NameOf(SectionThreeAction)
        End Function
        Public Shared Function SectionTwelveAction() As String
            Return NameOf(SectionTwelveAction)
        End Function
        Public Shared Function SectionTwoAction() As String
            Return NameOf(SectionTwoAction)
        End Function
        Public Shared Function SelectByTaskNameError() As String
            Return NameOf(SelectByTaskNameError)
        End Function
        Public Shared Function ServiceLogCaption() As String
            Return NameOf(ServiceLogCaption)
        End Function
        Public Shared Function ServiceLogSource() As String
            Return NameOf(ServiceLogSource)
        End Function
        Public Shared Function ServiceUriFormat() As String
            Return NameOf(ServiceUriFormat)
        End Function
        Public Shared Function SettingsFileCaption() As String
            Return NameOf(SettingsFileCaption)
        End Function
        Public Shared Function SettingsFileName() As String
            Return NameOf(SettingsFileName)
        End Function
        Public Shared Function SourceUserKey() As String
            Return NameOf(SourceUserKey)
        End Function
        Public Shared Function SpaceAfterSlash() As String
            Return NameOf(SpaceAfterSlash)
        End Function
        Public Shared Function SpaceBeforeSlash() As String
            Return NameOf(SpaceBeforeSlash)
        End Function
        Public Shared Function StartTimeKey() As String
            Return NameOf(StartTimeKey)
        End Function
        Public Shared Function StartedMessage() As String
            Return NameOf(StartedMessage)
        End Function
        Public Shared Function StatusColumnName() As String
            Return NameOf(StatusColumnName)
        End Function
        Public Shared Function StorageSpaceText() As String
            Return NameOf(StorageSpaceText)
        End Function
        Public Shared Function SupportAction() As String
            Return NameOf(SupportAction)
        End Function
        Public Shared Function SupportArgument() As String
            Return NameOf(SupportArgument)
        End Function
        Public Shared Function TargetProcessName() As String
            Return NameOf(TargetProcessName)
        End Function
        Public Shared Function TaskActiveKey() As String
            Return NameOf(TaskActiveKey)
        End Function
        Public Shared Function TaskNameKey() As String
            Return NameOf(TaskNameKey)
        End Function
        Public Shared Function TaskPropertiesAction() As String
            Return NameOf(TaskPropertiesAction)
        End Function
        Public Shared Function TaskStatusPrefix() As String
            Return NameOf(TaskStatusPrefix)
        End Function
        Public Shared Function TemplateFileName() As String
            Return NameOf(TemplateFileName)
        End Function
        Public Shared Function TemplateLogSource() As String
            Return NameOf(TemplateLogSource)
        End Function
        Public Shared Function TemplatesFileName() As String
            Return NameOf(TemplatesFileName)
        End Function
        Public Shared Function TemplatesFolder() As String
            Return NameOf(TemplatesFolder)
        End Function
        Public Shared Function TitlePrefix() As String
            Return NameOf(TitlePrefix)
        End Function
        Public Shared Function TitleSuffix() As String
            Return NameOf(TitleSuffix)
        End Function
        Public Shared Function UnknownTaskType() As String
            Return NameOf(UnknownTaskType)
        End Function
        Public Shared Function UsageQuotaPrefix() As String
            Return NameOf(UsageQuotaPrefix)
        End Function
    End Class
End Namespace

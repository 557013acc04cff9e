Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class for Resource.resx (each value is its own name).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Resource

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resource", GetType(Resource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to BytesSuffix.
        '''</summary>
        Friend Shared ReadOnly Property BytesSuffix() As String
            Get
                Return ResourceManager.GetString("BytesSuffix", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ControlResourceID.
        '''</summary>
        Friend Shared ReadOnly Property ControlResourceID() As String
            Get
                Return ResourceManager.GetString("ControlResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransLabelID.
        '''</summary>
        Friend Shared ReadOnly Property DataTransLabelID() As String
            Get
                Return ResourceManager.GetString("DataTransLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransLabelPanelID.
        '''</summary>
        Friend Shared ReadOnly Property DataTransLabelPanelID() As String
            Get
                Return ResourceManager.GetString("DataTransLabelPanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransLabelResourceID.
        '''</summary>
        Friend Shared ReadOnly Property DataTransLabelResourceID() As String
            Get
                Return ResourceManager.GetString("DataTransLabelResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransferredLabel.
        '''</summary>
        Friend Shared ReadOnly Property DataTransferredLabel() As String
            Get
                Return ResourceManager.GetString("DataTransferredLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransferredValueLabelID.
        '''</summary>
        Friend Shared ReadOnly Property DataTransferredValueLabelID() As String
            Get
                Return ResourceManager.GetString("DataTransferredValueLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DataTransferredValueLabelText.
        '''</summary>
        Friend Shared ReadOnly Property DataTransferredValueLabelText() As String
            Get
                Return ResourceManager.GetString("DataTransferredValueLabelText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DayResourceID.
        '''</summary>
        Friend Shared ReadOnly Property DayResourceID() As String
            Get
                Return ResourceManager.GetString("DayResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DaysLabel.
        '''</summary>
        Friend Shared ReadOnly Property DaysLabel() As String
            Get
                Return ResourceManager.GetString("DaysLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ElapsedDateValue.
        '''</summary>
        Friend Shared ReadOnly Property ElapsedDateValue() As String
            Get
                Return ResourceManager.GetString("ElapsedDateValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ElaspsedDateText.
        '''</summary>
        Friend Shared ReadOnly Property ElaspsedDateText() As String
            Get
                Return ResourceManager.GetString("ElaspsedDateText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalDaysPanelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalDaysPanelID() As String
            Get
                Return ResourceManager.GetString("EvalDaysPanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalDaysResourceID.
        '''</summary>
        Friend Shared ReadOnly Property EvalDaysResourceID() As String
            Get
                Return ResourceManager.GetString("EvalDaysResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalDaysValLabelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalDaysValLabelID() As String
            Get
                Return ResourceManager.GetString("EvalDaysValLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalLicenseLimitPanelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalLicenseLimitPanelID() As String
            Get
                Return ResourceManager.GetString("EvalLicenseLimitPanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalLicenseLimitValuePanelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalLicenseLimitValuePanelID() As String
            Get
                Return ResourceManager.GetString("EvalLicenseLimitValuePanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalLicensePeriodResourceID.
        '''</summary>
        Friend Shared ReadOnly Property EvalLicensePeriodResourceID() As String
            Get
                Return ResourceManager.GetString("EvalLicensePeriodResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalLicenseStatusLabelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalLicenseStatusLabelID() As String
            Get
                Return ResourceManager.GetString("EvalLicenseStatusLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalUsageLabelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalUsageLabelID() As String
            Get
                Return ResourceManager.GetString("EvalUsageLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalUsageLabelText.
        '''</summary>
        Friend Shared ReadOnly Property EvalUsageLabelText() As String
            Get
                Return ResourceManager.GetString("EvalUsageLabelText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalUsagePanelID.
        '''</summary>
        Friend Shared ReadOnly Property EvalUsagePanelID() As String
            Get
                Return ResourceManager.GetString("EvalUsagePanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EvalVersionResourceID.
        '''</summary>
        Friend Shared ReadOnly Property EvalVersionResourceID() As String
            Get
                Return ResourceManager.GetString("EvalVersionResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ExpiredResourceID.
        '''</summary>
        Friend Shared ReadOnly Property ExpiredResourceID() As String
            Get
                Return ResourceManager.GetString("ExpiredResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ExpiredResourceText.
        '''</summary>
        Friend Shared ReadOnly Property ExpiredResourceText() As String
            Get
                Return ResourceManager.GetString("ExpiredResourceText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to FilesResourceID.
        '''</summary>
        Friend Shared ReadOnly Property FilesResourceID() As String
            Get
                Return ResourceManager.GetString("FilesResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to FoldersResourceID.
        '''</summary>
        Friend Shared ReadOnly Property FoldersResourceID() As String
            Get
                Return ResourceManager.GetString("FoldersResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to FromInstallDateToTodateResourceId.
        '''</summary>
        Friend Shared ReadOnly Property FromInstallDateToTodateResourceId() As String
            Get
                Return ResourceManager.GetString("FromInstallDateToTodateResourceId", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to FullVersionResourceID.
        '''</summary>
        Friend Shared ReadOnly Property FullVersionResourceID() As String
            Get
                Return ResourceManager.GetString("FullVersionResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to GetUnitWithSizeMethodName.
        '''</summary>
        Friend Shared ReadOnly Property GetUnitWithSizeMethodName() As String
            Get
                Return ResourceManager.GetString("GetUnitWithSizeMethodName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InfoPanelLabelFontName.
        '''</summary>
        Friend Shared ReadOnly Property InfoPanelLabelFontName() As String
            Get
                Return ResourceManager.GetString("InfoPanelLabelFontName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InitializeEvalRowsMethodName.
        '''</summary>
        Friend Shared ReadOnly Property InitializeEvalRowsMethodName() As String
            Get
                Return ResourceManager.GetString("InitializeEvalRowsMethodName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InitializeUsageStatisticsMethodName.
        '''</summary>
        Friend Shared ReadOnly Property InitializeUsageStatisticsMethodName() As String
            Get
                Return ResourceManager.GetString("InitializeUsageStatisticsMethodName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InstaledDateLabel.
        '''</summary>
        Friend Shared ReadOnly Property InstaledDateLabel() As String
            Get
                Return ResourceManager.GetString("InstaledDateLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InstalledDateText.
        '''</summary>
        Friend Shared ReadOnly Property InstalledDateText() As String
            Get
                Return ResourceManager.GetString("InstalledDateText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InstalledDateValue.
        '''</summary>
        Friend Shared ReadOnly Property InstalledDateValue() As String
            Get
                Return ResourceManager.GetString("InstalledDateValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InstalledDateValueLabel.
        '''</summary>
        Friend Shared ReadOnly Property InstalledDateValueLabel() As String
            Get
                Return ResourceManager.GetString("InstalledDateValueLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ItemsProcessedLabel.
        '''</summary>
        Friend Shared ReadOnly Property ItemsProcessedLabel() As String
            Get
                Return ResourceManager.GetString("ItemsProcessedLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to JapResStringsFilePath.
        '''</summary>
        Friend Shared ReadOnly Property JapResStringsFilePath() As String
            Get
                Return ResourceManager.GetString("JapResStringsFilePath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to KbSuffix.
        '''</summary>
        Friend Shared ReadOnly Property KbSuffix() As String
            Get
                Return ResourceManager.GetString("KbSuffix", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Label1.
        '''</summary>
        Friend Shared ReadOnly Property Label1() As String
            Get
                Return ResourceManager.GetString("Label1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Label2.
        '''</summary>
        Friend Shared ReadOnly Property Label2() As String
            Get
                Return ResourceManager.GetString("Label2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Label3.
        '''</summary>
        Friend Shared ReadOnly Property Label3() As String
            Get
                Return ResourceManager.GetString("Label3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LabelFromInstalled.
        '''</summary>
        Friend Shared ReadOnly Property LabelFromInstalled() As String
            Get
                Return ResourceManager.GetString("LabelFromInstalled", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LicenseTablePanel.
        '''</summary>
        Friend Shared ReadOnly Property LicenseTablePanel() As String
            Get
                Return ResourceManager.GetString("LicenseTablePanel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LicenseTypeLabel.
        '''</summary>
        Friend Shared ReadOnly Property LicenseTypeLabel() As String
            Get
                Return ResourceManager.GetString("LicenseTypeLabel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LimitReachedResourceText.
        '''</summary>
        Friend Shared ReadOnly Property LimitReachedResourceText() As String
            Get
                Return ResourceManager.GetString("LimitReachedResourceText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to LinkLabel1.
        '''</summary>
        Friend Shared ReadOnly Property LinkLabel1() As String
            Get
                Return ResourceManager.GetString("LinkLabel1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NotApplicableMsg.
        '''</summary>
        Friend Shared ReadOnly Property NotApplicableMsg() As String
            Get
                Return ResourceManager.GetString("NotApplicableMsg", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OutOfResourceID.
        '''</summary>
        Friend Shared ReadOnly Property OutOfResourceID() As String
            Get
                Return ResourceManager.GetString("OutOfResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OverAllPanel.
        '''</summary>
        Friend Shared ReadOnly Property OverAllPanel() As String
            Get
                Return ResourceManager.GetString("OverAllPanel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Panel3.
        '''</summary>
        Friend Shared ReadOnly Property Panel3() As String
            Get
                Return ResourceManager.GetString("Panel3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ReadOnlyVersionResourceID.
        '''</summary>
        Friend Shared ReadOnly Property ReadOnlyVersionResourceID() As String
            Get
                Return ResourceManager.GetString("ReadOnlyVersionResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ReadWriteVersionResourceID.
        '''</summary>
        Friend Shared ReadOnly Property ReadWriteVersionResourceID() As String
            Get
                Return ResourceManager.GetString("ReadWriteVersionResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to RegisteredResourceID.
        '''</summary>
        Friend Shared ReadOnly Property RegisteredResourceID() As String
            Get
                Return ResourceManager.GetString("RegisteredResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ResStringsFilePath.
        '''</summary>
        Friend Shared ReadOnly Property ResStringsFilePath() As String
            Get
                Return ResourceManager.GetString("ResStringsFilePath", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ShowEvalInfoPanelMethodName.
        '''</summary>
        Friend Shared ReadOnly Property ShowEvalInfoPanelMethodName() As String
            Get
                Return ResourceManager.GetString("ShowEvalInfoPanelMethodName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SpaceWithDatSeperator.
        '''</summary>
        Friend Shared ReadOnly Property SpaceWithDatSeperator() As String
            Get
                Return ResourceManager.GetString("SpaceWithDatSeperator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to StringChar.
        '''</summary>
        Friend Shared ReadOnly Property StringChar() As String
            Get
                Return ResourceManager.GetString("StringChar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SuffixFormat.
        '''</summary>
        Friend Shared ReadOnly Property SuffixFormat() As String
            Get
                Return ResourceManager.GetString("SuffixFormat", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ToPeriodConstant.
        '''</summary>
        Friend Shared ReadOnly Property ToPeriodConstant() As String
            Get
                Return ResourceManager.GetString("ToPeriodConstant", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TotalDataTransferredText.
        '''</summary>
        Friend Shared ReadOnly Property TotalDataTransferredText() As String
            Get
                Return ResourceManager.GetString("TotalDataTransferredText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TotalDataTransferredValue.
        '''</summary>
        Friend Shared ReadOnly Property TotalDataTransferredValue() As String
            Get
                Return ResourceManager.GetString("TotalDataTransferredValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TotalItemProcessedText.
        '''</summary>
        Friend Shared ReadOnly Property TotalItemProcessedText() As String
            Get
                Return ResourceManager.GetString("TotalItemProcessedText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TotalItemProcessedValue.
        '''</summary>
        Friend Shared ReadOnly Property TotalItemProcessedValue() As String
            Get
                Return ResourceManager.GetString("TotalItemProcessedValue", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UnlicensedResourceID.
        '''</summary>
        Friend Shared ReadOnly Property UnlicensedResourceID() As String
            Get
                Return ResourceManager.GetString("UnlicensedResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UnlimitedDateAndFileResourceID.
        '''</summary>
        Friend Shared ReadOnly Property UnlimitedDateAndFileResourceID() As String
            Get
                Return ResourceManager.GetString("UnlimitedDateAndFileResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UnlimitedResourceID.
        '''</summary>
        Friend Shared ReadOnly Property UnlimitedResourceID() As String
            Get
                Return ResourceManager.GetString("UnlimitedResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UpdateLicenseStatusMethodName.
        '''</summary>
        Friend Shared ReadOnly Property UpdateLicenseStatusMethodName() As String
            Get
                Return ResourceManager.GetString("UpdateLicenseStatusMethodName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageInformationDialog1.
        '''</summary>
        Friend Shared ReadOnly Property UsageInformationDialog1() As String
            Get
                Return ResourceManager.GetString("UsageInformationDialog1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageInformationDialogClassName.
        '''</summary>
        Friend Shared ReadOnly Property UsageInformationDialogClassName() As String
            Get
                Return ResourceManager.GetString("UsageInformationDialogClassName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsLinkLabelID.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsLinkLabelID() As String
            Get
                Return ResourceManager.GetString("UsageStatsLinkLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsLinkLabelPanelID.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsLinkLabelPanelID() As String
            Get
                Return ResourceManager.GetString("UsageStatsLinkLabelPanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsLinkLabelResourceID.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsLinkLabelResourceID() As String
            Get
                Return ResourceManager.GetString("UsageStatsLinkLabelResourceID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsValueLabelID.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsValueLabelID() As String
            Get
                Return ResourceManager.GetString("UsageStatsValueLabelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsValueLabelPanelID.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsValueLabelPanelID() As String
            Get
                Return ResourceManager.GetString("UsageStatsValueLabelPanelID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UsageStatsValueLabelText.
        '''</summary>
        Friend Shared ReadOnly Property UsageStatsValueLabelText() As String
            Get
                Return ResourceManager.GetString("UsageStatsValueLabelText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblElapsedDays.
        '''</summary>
        Friend Shared ReadOnly Property lblElapsedDays() As String
            Get
                Return ResourceManager.GetString("lblElapsedDays", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblTotalDataTransferred.
        '''</summary>
        Friend Shared ReadOnly Property lblTotalDataTransferred() As String
            Get
                Return ResourceManager.GetString("lblTotalDataTransferred", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblTotalItemsProcessed.
        '''</summary>
        Friend Shared ReadOnly Property lblTotalItemsProcessed() As String
            Get
                Return ResourceManager.GetString("lblTotalItemsProcessed", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblUsageStatistics.
        '''</summary>
        Friend Shared ReadOnly Property lblUsageStatistics() As String
            Get
                Return ResourceManager.GetString("lblUsageStatistics", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

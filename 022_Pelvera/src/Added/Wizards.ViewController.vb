' The list updater wizard's string table of page names, titles and descriptions that its navigators
' (Wizards/Navigators DefaultTaskNavigator, BatchTaskNavigator) read; declared nowhere in the first commit. Each
' member returns its own name as placeholder (distinct names, so the navigators' page keys stay apart).
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards

    Public NotInheritable Class ViewController
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property [ActionView]() As String
            Get
                Return NameOf([ActionView])
            End Get
        End Property
        Public Shared ReadOnly Property [BatchTaskInfo]() As String
            Get
                Return NameOf([BatchTaskInfo])
            End Get
        End Property
        Public Shared ReadOnly Property [ConnectionErrMsg]() As String
            Get
                Return NameOf([ConnectionErrMsg])
            End Get
        End Property
        Public Shared ReadOnly Property [DeltaRuleMappingView]() As String
            Get
                Return NameOf([DeltaRuleMappingView])
            End Get
        End Property
        Public Shared ReadOnly Property [DestinationListViewDescription]() As String
            Get
                Return NameOf([DestinationListViewDescription])
            End Get
        End Property
        Public Shared ReadOnly Property [DestinationListViewTitle]() As String
            Get
                Return NameOf([DestinationListViewTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [DestinationLocationTitle]() As String
            Get
                Return NameOf([DestinationLocationTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [FileNameTemplateSettingView]() As String
            Get
                Return NameOf([FileNameTemplateSettingView])
            End Get
        End Property
        Public Shared ReadOnly Property [MappingLoadOption]() As String
            Get
                Return NameOf([MappingLoadOption])
            End Get
        End Property
        Public Shared ReadOnly Property [MappingTemplate]() As String
            Get
                Return NameOf([MappingTemplate])
            End Get
        End Property
        Public Shared ReadOnly Property [MetadataCustomizeView]() As String
            Get
                Return NameOf([MetadataCustomizeView])
            End Get
        End Property
        Public Shared ReadOnly Property [QuickUpdateClassificationNameView]() As String
            Get
                Return NameOf([QuickUpdateClassificationNameView])
            End Get
        End Property
        Public Shared ReadOnly Property [QuickUpdateConnectionInfo]() As String
            Get
                Return NameOf([QuickUpdateConnectionInfo])
            End Get
        End Property
        Public Shared ReadOnly Property [QuickUpdateSiteUrlLocationView]() As String
            Get
                Return NameOf([QuickUpdateSiteUrlLocationView])
            End Get
        End Property
        Public Shared ReadOnly Property [QuickUpdateSiteUrlView]() As String
            Get
                Return NameOf([QuickUpdateSiteUrlView])
            End Get
        End Property
        Public Shared ReadOnly Property [QuickUpdateUrlClassificationView]() As String
            Get
                Return NameOf([QuickUpdateUrlClassificationView])
            End Get
        End Property
        Public Shared ReadOnly Property [RemoteConnectionView]() As String
            Get
                Return NameOf([RemoteConnectionView])
            End Get
        End Property
        Public Shared ReadOnly Property [SaveLoadMapping]() As String
            Get
                Return NameOf([SaveLoadMapping])
            End Get
        End Property
        Public Shared ReadOnly Property [SettingsView]() As String
            Get
                Return NameOf([SettingsView])
            End Get
        End Property
        Public Shared ReadOnly Property [SourceList]() As String
            Get
                Return NameOf([SourceList])
            End Get
        End Property
        Public Shared ReadOnly Property [SourceListViewDescription]() As String
            Get
                Return NameOf([SourceListViewDescription])
            End Get
        End Property
        Public Shared ReadOnly Property [SourceListViewDescription2]() As String
            Get
                Return NameOf([SourceListViewDescription2])
            End Get
        End Property
        Public Shared ReadOnly Property [SourceListViewTitle]() As String
            Get
                Return NameOf([SourceListViewTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [SourceLocationTitle]() As String
            Get
                Return NameOf([SourceLocationTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [UpdateColumnMapping]() As String
            Get
                Return NameOf([UpdateColumnMapping])
            End Get
        End Property
        Public Shared ReadOnly Property [UpdateRules]() As String
            Get
                Return NameOf([UpdateRules])
            End Get
        End Property
        Public Shared ReadOnly Property [UpdateRulesViewTitle]() As String
            Get
                Return NameOf([UpdateRulesViewTitle])
            End Get
        End Property
        Public Shared ReadOnly Property [UpdateRulesViewTitle2]() As String
            Get
                Return NameOf([UpdateRulesViewTitle2])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlClassificationNameSettingView]() As String
            Get
                Return NameOf([UrlClassificationNameSettingView])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlCredantialViewDescription1]() As String
            Get
                Return NameOf([UrlCredantialViewDescription1])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlCredentialView]() As String
            Get
                Return NameOf([UrlCredentialView])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlCredentialViewDescription]() As String
            Get
                Return NameOf([UrlCredentialViewDescription])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlLocationViewDescription]() As String
            Get
                Return NameOf([UrlLocationViewDescription])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlLocationViewDescription1]() As String
            Get
                Return NameOf([UrlLocationViewDescription1])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlSelectionView]() As String
            Get
                Return NameOf([UrlSelectionView])
            End Get
        End Property
        Public Shared ReadOnly Property [UrlUpdateRulesView]() As String
            Get
                Return NameOf([UrlUpdateRulesView])
            End Get
        End Property
        Public Shared ReadOnly Property [WriteToLogMsgConnection]() As String
            Get
                Return NameOf([WriteToLogMsgConnection])
            End Get
        End Property
    End Class
End Namespace

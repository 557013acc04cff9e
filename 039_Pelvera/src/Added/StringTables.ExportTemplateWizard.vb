' The string tables of the export template wizard's source site page (MessageStrings, HelpStrings, LicenseStrings,
' LogStrings, ValidationMessages), which no file holds: placeholders, each member its own name (hidden texts are not
' decoded). Classes of the page's namespace (System.ServiceModel's Friend MessageStrings is otherwise found first).

Namespace ExportTemplateWizard

    Friend NotInheritable Class MessageStrings
        Public Shared ReadOnly Property [Connecting] As String = NameOf([Connecting])
        Public Shared ReadOnly Property [EnterUserName] As String = NameOf([EnterUserName])
        Public Shared ReadOnly Property [InvalidUserName] As String = NameOf([InvalidUserName])
        Public Shared ReadOnly Property [SourceTagLabel] As String = NameOf([SourceTagLabel])
    End Class

    Friend NotInheritable Class HelpStrings
        Public Shared ReadOnly Property [HelpNotFound] As String = NameOf([HelpNotFound])
        Public Shared ReadOnly Property [HelpTopic] As String = NameOf([HelpTopic])
        Public Shared ReadOnly Property [HelpViewer] As String = NameOf([HelpViewer])
    End Class

    Friend NotInheritable Class LicenseStrings
        Public Shared ReadOnly Property [ProductTitle] As String = NameOf([ProductTitle])
    End Class

    Friend NotInheritable Class LogStrings
        Public Shared ReadOnly Property [ActiveCheck] As String = NameOf([ActiveCheck])
        Public Shared ReadOnly Property [ActiveStatus] As String = NameOf([ActiveStatus])
        Public Shared ReadOnly Property [ConnectFailed] As String = NameOf([ConnectFailed])
        Public Shared ReadOnly Property [ConnectSource] As String = NameOf([ConnectSource])
        Public Shared ReadOnly Property [CredentialFailed] As String = NameOf([CredentialFailed])
        Public Shared ReadOnly Property [CredentialSource] As String = NameOf([CredentialSource])
        Public Shared ReadOnly Property [LoadFailed] As String = NameOf([LoadFailed])
        Public Shared ReadOnly Property [SelectUserFailed] As String = NameOf([SelectUserFailed])
        Public Shared ReadOnly Property [ValidateFailed] As String = NameOf([ValidateFailed])
    End Class

    Friend NotInheritable Class ValidationMessages
        Public Shared ReadOnly Property [EnterSiteUrl] As String = NameOf([EnterSiteUrl])
    End Class

End Namespace

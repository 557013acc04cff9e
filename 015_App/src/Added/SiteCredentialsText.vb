' The texts the site credentials page (App.Export.Forms.SiteCredentialsPage) names bare through its import of
' Pelvera.SPListX.Shared, which no file holds. The user-name separators, the password box's marker texts, the two
' user-name messages and the link's program are the ones its sibling SiteConnectionPage writes as literals for the same
' checks; the log categories and the message caption stand under their own names.
Namespace Pelvera.SPListX.Shared

    Public Module SiteCredentialsText

        Public Const SlashSeparator As String = "\"
        Public Const atSymbol As String = "@"
        Public Const PasswordString As String = "********"
        Public Const WindowsString As String = "Real Password"
        Public Const UsernamEmptyMessage As String = "Select a profile from the list or enter the user name."
        Public Const UsernamEmptyMessage1 As String = "Enter the user name in the correct format."
        Public Const NeedInput As String = "NeedInput"
        Public Const KnowledgeBaseArticleLinkText As String = "explorer.exe"
        Public Const SharePointLoginControlSubTopicLink As String = "#SharePointLoginControlSubTopicLink"
        Public Const ProvideDetailLoadError As String = "ProvideDetailLoadError"
        Public Const ProvideDetailSaveError As String = "ProvideDetailSaveError"
        Public Const ProvideDetailValidateError As String = "ProvideDetailValidateError"
        Public Const ProvideGenericLoadError As String = "ProvideGenericLoadError"

        ''' <summary>The page's log category.</summary>
        Public NotInheritable Class SPListX
            Public Const Export As String = "Export"
            Private Sub New()
            End Sub
        End Class

        ''' <summary>The log category of the profile list's selection.</summary>
        Public NotInheritable Class ResourceProvider
            Public Const GetImportTaskLoadError As String = "GetImportTaskLoadError"
            Private Sub New()
            End Sub
        End Class

    End Module

End Namespace

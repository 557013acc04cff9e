' The advanced search rule page's (AdvancedSearchRuleWizard.AdvancedSearchRulePage) members that it and its designer
' call and no file holds: the banner texts (WizardViews FormView heading and description) and, after each edit or message,
' the clearing of the page's error icons (as the other rule pages do, WizardViews.WizardPageBase.ClearError).
Namespace AdvancedSearchRuleWizard

Partial Friend Class AdvancedSearchRulePage

    Private Sub SetTitleText(ByVal title As String)
        SetHeading(title)
    End Sub

    Private Sub SetDescriptionText(ByVal description As String)
        SetDescription(description)
    End Sub

    Private Sub RemoveAnyToolTip()
        ClearError()
    End Sub

End Class

End Namespace

Namespace StringHelpers

    ''' <summary>A value put into a search rule (the advanced search rule page, the search rule editor): SecureStrings.ServerNameFormatter's quoted literal.</summary>
    Public NotInheritable Class TextFormatter

        Private Sub New()
        End Sub

        Public Shared Function EncodeValue(ByVal value As String) As String
            Return SecureStrings.ServerNameFormatter.FormatValue(value)
        End Function

        Public Shared Function EncodeWildcardValue(ByVal value As String) As String
            Return SecureStrings.ServerNameFormatter.FormatValue(value)
        End Function

        ' The search rule editor's names for the same quoting.
        Public Shared Function CreateSearchQueryEQUALCondition(ByVal value As String) As String
            Return SecureStrings.ServerNameFormatter.FormatValue(value)
        End Function

        Public Shared Function CreateSearchQueryContainCondition(ByVal value As String) As String
            Return SecureStrings.ServerNameFormatter.FormatValue(value)
        End Function

    End Class

End Namespace

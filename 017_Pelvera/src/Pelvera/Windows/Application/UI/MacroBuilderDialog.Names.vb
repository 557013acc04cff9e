' The macro builder's members under the names that the list exporter's wizard pages (015) call: the
' same file-name switch, column captions, brace style and result.
Namespace Pelvera.Windows.Application.UI
Partial Public NotInheritable Class MacroBuilderDialog

    Public Property SupportsFileNameMacros() As Boolean
        Get
            Return IsFile
        End Get
        Set(ByVal value As Boolean)
            IsFile = value
        End Set
    End Property

    Public Sub SetTemplateFieldLabels(ByVal macroTitle As String, ByVal valueTitle As String)
        SetMacroHeaderTitle(macroTitle, valueTitle)
    End Sub

    Public Sub SetMacroFieldParenthesis(ByVal parenthesis As MacroFieldParenthesis)
        MacroBraceStyle = parenthesis
    End Sub

    Public Function GetMacroString() As String
        Return Result
    End Function

End Class
End Namespace

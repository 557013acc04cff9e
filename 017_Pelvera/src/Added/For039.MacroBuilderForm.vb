' The macro builder under the names 039's column mapping editor (ActivityLogExport.MappingEditorForm, which opens it as
' MacroBuilderForm: the same constructor (banner, result, macros)) calls: the result's text selected, the default
' expression shown while the result is empty, the built value.
Namespace Pelvera.Windows.Application.UI
Partial Public NotInheritable Class MacroBuilderDialog

    Public Sub SelectfinalValue(ByVal selectResult As Boolean)
        If selectResult Then ResultTextBox.SelectAll()
    End Sub

    Public Sub ShowDefaultExpressionOnLoad(ByVal expressionType As String, ByVal expression As String)
        DefaultMacroValue = expression
    End Sub

    Public Function GetSelectedMacroValues() As String
        Return Result
    End Function

End Class
End Namespace

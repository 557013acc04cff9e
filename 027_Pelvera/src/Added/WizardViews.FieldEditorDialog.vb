' What 039's check-in options page (App/Export/Ui/CheckInOptionsPage) calls on the macro field editor (WizardViews.FieldEditorDialog,
' 017's MacroBuilderDialog), under its names: custom macros allowed, the fields' header titles, the style the fields
' are written in, and the text built.
Namespace WizardViews

    Partial Public Class FieldEditorDialog
        Public Sub setAllowCustomMacrosValue(ByVal value As Boolean)
            _dialog.EnableInternalMacros(value)
        End Sub

        Public Sub SetDocumentSystemMacros(ByVal macroTitle As String, ByVal valueTitle As String)
            _dialog.SetMacroHeaderTitle(macroTitle, valueTitle)
        End Sub

        Public Sub setFieldParenthesisOption(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            _dialog.SetMacroFieldParenthesis(parenthesis)
        End Sub

        Public Function SelectedMacroString() As String
            Return _dialog.Result
        End Function
    End Class

End Namespace

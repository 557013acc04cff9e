' The formula editor and the formula lexer of the formula dialog (ActivityLogExport.FormulaDialog), under the names
' that dialog uses: 020's formula editor (as 027's function builder has it, Pelvera.DMS.Controls.RTBTextControl)
' and 020's FormulaLexer, whose per-character tokens (none for white space outside quotes) the dialog checks.
Namespace NroIQZ

    Public Class FormulaTextEditor
        Inherits Pelvera.DMS.Controls.RTBTextControl

        ''' <summary>
        ''' 020's editor colours its text on every change and keeps no images for a colour mode: nothing to load.
        ''' </summary>
        Public Sub LoadColorModeImages()
        End Sub

    End Class

    Public NotInheritable Class FormulaParser

        Private Sub New()
        End Sub

        Public Shared Function RetrieveCharLevelListOfTextItemsWithoutWhiteSpace(ByVal formula As String) As List(Of ActivityViews.TextToken)
            Return ActivityViews.FormulaLexer.Tokenize(formula)
        End Function

    End Class

End Namespace

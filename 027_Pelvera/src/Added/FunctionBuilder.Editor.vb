' The formula editor FunctionBuilder's designer creates: 020's ActivityViews.FormulaEditor (its control is named
' RTBTextControl there), under the name the designer gives it. The tokens FunctionBuilder checks are 020's
' FormulaLexer tokens (project aliases TextToken, TextTokenizer).
Namespace Pelvera.DMS.Controls
    Public Class RTBTextControl
        Inherits Global.ActivityViews.FormulaEditor
    End Class
End Namespace

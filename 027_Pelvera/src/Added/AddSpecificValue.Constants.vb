' The action the specific-value dialog (AddSpecificValue) presets on each destination row, which no file holds: a
' placeholder, its own name. Nested in the dialog, the one class that reads it: a Constants type in its namespace would
' hide Microsoft.VisualBasic's Constants from the other dialogs there (ColumnManagerDialog reads Constants.vbCrLf).
Namespace Pelvera.Dockit.UIManagement
    Partial Public Class AddSpecificValue

        Private NotInheritable Class Constants
            Public Const Remove As String = NameOf(Remove)
        End Class

    End Class
End Namespace

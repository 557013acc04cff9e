' The save-as-template dialog's (Dialogs/SaveAsNewTemplete) GetString, which no file declares: the text of
' the named resource of this part, or the name itself as a placeholder where the part holds none.
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Partial Public Class SaveAsNewTemplete

        Private Shared Function GetString(ByVal name As String) As String
            Dim text As String = My.Resources.Resources.ResourceManager.GetString(name)
            Return If(text, name)
        End Function

    End Class

End Namespace

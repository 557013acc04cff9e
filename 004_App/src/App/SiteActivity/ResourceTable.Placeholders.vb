' Members of the string table that its callers use and that hold no text in the table's block: each
' returns its own name as a placeholder.
Namespace App.SiteActivity
Partial Friend NotInheritable Class ResourceTable
    Friend Shared Function Έ() As String
        Return NameOf(Έ)
    End Function
    Friend Shared Function Ή() As String
        Return NameOf(Ή)
    End Function
    Friend Shared Function Ί() As String
        Return NameOf(Ί)
    End Function
    Friend Shared Function Ό() As String
        Return NameOf(Ό)
    End Function
    Friend Shared Function Ύ() As String
        Return NameOf(Ύ)
    End Function
    Friend Shared Function Ώ() As String
        Return NameOf(Ώ)
    End Function
    Friend Shared Function ΐ() As String
        Return NameOf(ΐ)
    End Function
    Friend Shared Function Α() As String
        Return NameOf(Α)
    End Function
End Class
End Namespace

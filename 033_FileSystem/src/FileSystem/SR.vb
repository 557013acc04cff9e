Namespace FileSystem

''' <summary>
''' The resource string table that FSWavSpecialPropertyReader reads is missing from the first
''' commit: each key is a placeholder that returns the key itself (no text is restored).
''' </summary>
Friend NotInheritable Class SR
    Friend Shared Function GetString(ByVal name As String) As String
        Return name
    End Function
End Class

End Namespace

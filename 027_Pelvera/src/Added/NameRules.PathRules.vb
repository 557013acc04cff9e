' Written from its callers (SharePointConnection DestinationNameDialog, DestinationNameForm): the name check they
' make before a destination name is accepted. The first commit holds no such class.
Namespace NameRules
    Public NotInheritable Class PathRules
        Private Sub New()
        End Sub

        ''' <summary>True when the name holds no character that a file name may not hold.</summary>
        Public Shared Function IsValidName(ByVal name As String) As Boolean
            Return name.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0
        End Function

        ''' <summary>The rename dialog's character check (RenameDocumentForm): True when the name holds a character that a file name may not hold.</summary>
        Public Shared Function InvalidCharsExist(ByVal name As String) As Boolean
            Return Not IsValidName(name)
        End Function
    End Class
End Namespace

' What the folder options page (App/MetadataPages/FolderOptionsPage) names and no file holds, written from it: the error
' provider its designer clears (ErrorProviderMember) and the log line of its Load and Save (Utility.GetString: the event
' and the exception texts, one after the other).
Namespace App.MetadataPages

    Partial Class FolderOptionsPage

        Friend Property ErrorProviderMember As ErrorProvider

        Private NotInheritable Class Utility

            Private Sub New()
            End Sub

            Public Shared Function GetString(ByVal ParamArray parts As String()) As String
                Return String.Join(" ", parts)
            End Function

        End Class

    End Class

End Namespace

' The check of a file share with a stored profile (CredentialStorage.CredentialStore), written from its caller
' (ItemImport.FileShareDialog): the share must be a folder that can be reached and listed.
Imports System.IO

Namespace CredentialStorage

    Friend NotInheritable Class CredentialStore

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Whether the share can be reached; else False with the reason in errorMessage. The profile's
        ''' password is used by the system's own sign-in to the share. The last argument's use is not known
        ''' (its one caller passes False).
        ''' </summary>
        Public Shared Function ValidateLocation(ByVal location As String, ByVal profileName As String, ByVal password As String, ByRef errorMessage As String, ByVal validationOption As Boolean) As Boolean
            Try
                ' A missing or unreachable folder throws; its message is the reason.
                Directory.GetFileSystemEntries(location)
                Return True
            Catch ex As Exception
                errorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Writes to the trace that the share's earlier failure no longer holds.</summary>
        Public Shared Sub LogRemoved(ByVal location As String)
            Trace.WriteLine(location, NameOf(LogRemoved))
        End Sub

    End Class

End Namespace

' The members of the other version's host services that App/Credentials/CredentialsPage calls, beside those of
' ApplicationHost.vb: the same profile store (016's ProfileManagerBase), error log and program folder.
Namespace ApplicationHost

    Partial Public Class ProfileStore

        ''' <summary>The names of the stored profiles.</summary>
        Public Shared Function GetUserNames() As String()
            Return GetProfiles()
        End Function

        ''' <summary>True when a profile of that user name is stored.</summary>
        Public Shared Function ContainsUser(ByVal userName As String) As Boolean
            Return IsProfileExists(userName)
        End Function

        ''' <summary>Stores a new profile for the user name with its password.</summary>
        Public Shared Function AddUser(ByVal userName As String, ByVal password As String) As Boolean
            Return AddProfile(userName, password)
        End Function

        ''' <summary>Stores a new password for a stored profile (the profile is stored again).</summary>
        Public Shared Function UpdatePassword(ByVal userName As String, ByVal password As String) As Boolean
            RemoveProfile(userName)
            Return AddProfile(userName, password)
        End Function

    End Class

    ''' <summary>The program's folders as the other version's pages name them.</summary>
    Partial Public NotInheritable Class AppDirectories

        Private Sub New()
        End Sub

        ''' <summary>The folder of the program's help files: the program's own folder.</summary>
        Public Shared Function HelpDirectory() As String
            Return System.Windows.Forms.Application.StartupPath
        End Function

    End Class

End Namespace

Namespace LoggerProvider

    Partial Public NotInheritable Class LogManager

        ''' <summary>The program's error log.</summary>
        Public Shared Function Instance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function

    End Class

End Namespace

Namespace Dialogs

    ''' <summary>The credential profiles' manager as the wizard pages name it: SharePointConnection.CredentialManagerForm.</summary>
    Public Class ManageProfilesDialog
        Inherits SharePointConnection.CredentialManagerForm
    End Class

End Namespace
